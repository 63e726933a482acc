' Event handlers for Foxtable forms, each working on the table named after its form plus
' "_Table1". Form-load handlers set captions, widths, styles and dropdowns. Search boxes rebuild
' the table's in-memory Filter, while buttons set LoadFilter and LoadOrder and then reload rows
' from the data source with Load(True). Several actions first pass a permission check through
' Functions.Execute("ZMQX", key). The only shared state is the global Tables, Forms and Vars
' collections. Option Compare Text makes the VB "=" string comparisons below case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Print
Imports Foxtable.Public
Imports foxtable.Lib
Imports C1.C1Excel
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.IO
Imports System.Web
Imports Newtonsoft.Json.Linq
Imports AesForJwm
Imports System.Collections.Specialized

Partial Public Module UserCode

    Public Sub AZF9FFNmfqELvRtuu(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_df计算白名单").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AgKKVK00jVPGEwdRp(ByVal e As Foxtable.FormEventArgs)
        Dim dict As ListDictionary
        Dim T1 As Table = Tables(e.Form.Name & "_Table1")
        ' zwhs and zwss are paired by index, so both arrays must keep the same length and order,
        ' or captions land on the wrong column.
        Dim zwhs() As String = {"cYear", "province", "status", "isUsed", "hospitalStatus", "changdi1", "changdi2", "changdi3", "changdi4",
                                "changdi5", "startDate", "endDate", "remark", "drugType"}
        Dim zwss() As String = {"年份", "省区", "状态", "是否执行", "医院执行情况", "药品_1号", "药品_2号", "药品_3号", "药品_4号", "药品_5号", "开始执行日期", "结束日期", "备注", "药品类型"}
        For i As Integer = 0 To zwhs.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(zwhs(i)).Caption = zwss(i)
        Next
        ' BuildHeader runs after every caption is set, so the header is built from the new
        ' captions.
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
        '设置显示宽度
        Tables(e.Form.Name & "_Table1").SetColVisibleWidth("cYear|70|province|70|status|70|isUsed|70|hospitalStatus|125|drugType|70|changdi1|70|changdi2|70|changdi3|70|changdi4|70|changdi5|70|startDate|91|endDate|83|remark|365")
        '自定义颜色样式
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("正在执行", System.Drawing.Color.Lime, System.Drawing.Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("特殊省区数据", System.Drawing.Color.Yellow, System.Drawing.Color.Black)
        '完善商品状态下拉框
        dict = New ListDictionary()
        dict.Add(0, "未执行")
        dict.Add(1, "正在执行")
        ' The DataMap shows the stored 0/1 of isUsed as text. The filter that follows keeps only
        ' rows whose stored value is 1.
        Tables(e.Form.Name & "_Table1").Cols("isUsed").DataMap = dict
        '表格过滤掉
        Tables(e.Form.Name & "_Table1").Filter = "isUsed = 1"

        '设置状态下拉选项
        Tables(e.Form.Name & "_Table1").Cols("status").AllowDirectType = False
        ' With direct typing off, status can only take one of these five pipe-separated values.
        Tables(e.Form.Name & "_Table1").Cols("status").ComboList = "已过期|已中标|已挂网|二次议价|自主定价"

        ' T1 is the same table as the Tables(...) lookups above; these styles are added to the
        ' ones registered earlier.
        T1.DataTable.AddUserStyle("畅皓", System.Drawing.Color.Orange, System.Drawing.Color.Black)
        T1.DataTable.AddUserStyle("其他产品", System.Drawing.Color.Lime, System.Drawing.Color.Black)
        T1.DataTable.AddUserStyle("不明显", System.Drawing.Color.White, System.Drawing.Color.LightGray)
    End Sub

    Public Sub A16xoM6P6H4W1VbzK(ByVal e As Foxtable.ControlEventArgs)

        ' Single quotes are doubled to keep the filter literal valid, so O'Neil becomes O''Neil.
        ' An empty box gives like '%%', which matches every non-null value in the three columns.
        Dim kw As String = CStr(e.Sender.text).Replace("'", "''")
        Tables(e.Form.Name & "_table1").Filter = "公司邮箱 like '%" & kw & "%'  or 员工编号 like '%" & kw & "%' or 员工姓名 like '%" & kw & "%' "
    End Sub

    Public Sub A5JsyloBRETGDKLb3(ByVal e As Foxtable.ControlEventArgs)

        e.Form.Close()
    End Sub

    Public Sub AbslgtUaEDERtXqZY(ByVal e As Foxtable.ControlEventArgs)
        ' Reject drops the unsaved edits of the current row before the form closes.
        Tables("V招聘模块_招聘人才库").Current.Reject
        e.Form.Close
    End Sub

    Public Sub A9cTTVfuDQi9Pgfxv(ByVal e As Foxtable.FormEventArgs)
        ' wId is read from the global Vars entry that the opening code sets before showing this
        ' form.
        e.Form.Controls("wId").value = Vars("窗口传递参数数字")

        Dim zwhs() As String = {"createTime", "outStaffName", "cInvName", "cInvStd", "cInvNum", "cInvUnit", "batchNum"}
        Dim zwss() As String = {"出库日期", "出库责任人", "物料名称", "规格", "出库数量", "出库单位", "批号"}

        For i As Integer = 0 To zwhs.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(zwhs(i)).Caption = zwss(i)
        Next
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()

        e.Form.Controls("endDate").value = Now.Date
        ' The default range covers the last three days through today: if today is day 10,
        ' startDate is day 7 and endDate is day 10.
        e.Form.Controls("startDate").Value = now.AddDays(-3).Date
    End Sub

    Public Sub AoAQllEyJfZusq94y(ByVal e As Foxtable.ControlEventArgs)
        ' The empty Then branch means that holding any one of the three permission keys lets the
        ' handler continue; with none of them it shows a message and stops.
        If Functions.Execute("ZMQX", "证券_知识产权_专利模块_编辑") Or Functions.Execute("ZMQX", "证券_知识产权_专利模块_模块权限管理") Or Functions.Execute("ZMQX", "证券_知识产权_专利模块_总权限") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        Dim controlNames() As String = {"patentName", "inventor", "belongedCompany", "applyNum", "applyDate", "publishNum", "publishDate",
                                        "patentNum", "authNum", "authDate", "protection", "patentStatus", "effectionDate", "enterStatus",
                                        "patentType", "agent", "remarks", "patentClass"}

        For Each ele As String In controlNames
            ' Each listed control gets ReadOnly set to BooleanEnum value 2. Then button1 and
            ' button3 are enabled and the clicked button is disabled so it cannot be pressed
            ' again.
            e.Form.Controls(ele).ReadOnly = CType(2, BooleanEnum)
        Next
        e.Form.Controls("button1").enabled = True
        e.Form.Controls("button3").Enabled = True
        e.Sender.Enabled = False
    End Sub

    Public Sub AKzUS09Ck80JfG44P(ByVal e As Foxtable.ControlEventArgs)
        Dim T1 As Table = Tables(e.Form.Name & "_Table1")
        ' The table is emptied of rows and then of all columns, so its column set is rebuilt from
        ' the Excel header.
        T1.DataTable.DeleteFor("")
        ' Column names are copied into a list first because deleting from T1.Cols while looping
        ' over it would change the collection being enumerated.
        Dim tc As New List(Of String)
        For Each tj As Col In T1.Cols
            tc.Add(tj.Name)
        Next
        For Each te As String In tc
            T1.DataTable.DataCols.Delete(te)
        Next


        '导入excel
        Dim ofd As New OpenFileDialog
        ofd.Filter = "Excel文件|*.xls;*.xlsx"
        Dim filename As String
        If ofd.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        Else
            filename = ofd.FileName
        End If
        Dim maxRow As Integer = 20000 '导入excel最大行
        Dim book As New XLS.Book(filename)
        Dim SheetIndex As Integer = 0
        Dim sheet1 As XLS.Sheet = book.Sheets(SheetIndex)
        Dim colDictionary As New Dictionary(Of Integer, String)

        Dim colCount As Integer
        ' Row 0 is the header row, scanned across columns 0 to 50 until the first blank cell. Each
        ' non-blank name becomes a String column of length 100, and its index is kept in
        ' colDictionary.
        For i As Integer = 0 To 50
            Dim colName As String = sheet1(0, i).Text.Trim
            If colName = "" Then
                colCount = i
                Exit For
            Else
                colDictionary.Add(i, colName)
                T1.DataTable.DataCols.Add(colName, GetType(String), 100)
            End If
        Next

        '最大行
        Dim RowNumber As Integer
        ' The count stops at the first row whose column 0 is blank. If no blank turns up,
        ' RowNumber ends at maxRow + 1. Example: a header plus three data rows gives RowNumber 4,
        ' AddNew(3), and sheet rows 1 to 3 are copied into table rows 0 to 2.
        For RowNumber = 1 To maxRow
            If sheet1(RowNumber, 0).Text = "" Then
                Exit For
            End If
        Next
        If RowNumber > 1 Then
            T1.AddNew(RowNumber - 1)
        Else
            ' A blank first data row leaves the rebuilt columns with no rows.
            Exit Sub
        End If
        For i As Integer = 1 To RowNumber - 1
            Dim r As Row = T1.Rows(i - 1)
            For Each Item In colDictionary.Keys
                ' Each mapped column is copied as the cell's text, whatever type the Excel cell
                ' held.
                r(colDictionary(Item)) = sheet1(i, Item).Text
            Next
        Next
        '设置表头底色
        Dim cols() As String = {"工号", "姓名", "年", "月", "社保缴纳基数", "公积金缴纳基数", "医疗基数", "所属公司", "变更类型"}
        Dim lst As New List(Of String)
        lst.AddRange(cols)
        For Each tj As Col In T1.Cols
            ' Only columns whose header exactly matches one of these names get a lime header
            ' background.
            If lst.Contains(tj.Name) Then
                T1.SetHeaderCellBackColor(tj.Name, System.Drawing.Color.Lime)
            End If
        Next

    End Sub

    Public Sub ASKshWqCv3gPPNoue(ByVal e As Foxtable.ControlEventArgs)
        '过滤掉视图的计算数据
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 雇佣状态  = '在职' "
        '更改默认排序
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 到职日期 asc "
        ' Load(True) reloads rows from the data source using the LoadFilter and LoadOrder just
        ' set; both stay on the DataTable for later loads.
        Tables(e.Form.Name & "_table1").DataTable.Load(True)
    End Sub

    Public Sub ABK5MlkaTBYrsQKjZ(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name & "_Table1")
            .DataTable.LoadFilter = "id is not null"
            .DataTable.Load(True)
            ' Rows are loaded first and then sorted locally by id in descending order.
            .Sort = "id desc"
        End With
    End Sub

    Public Sub AvivrAai9X3opM7nd(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX", "商务_销售_商务销售管理_管理层") Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("未选中行")
        ElseIf Tables(e.Form.Name & "_Table1").Current.Item("isUsed") = 1 Then
            MsgBox("选中行正在执行,请先标记为未执行后才可删除")
        Else
            Dim result As DialogResult = MessageBox.Show("是否确认删除,确认后无法恢复?", "确认", MessageBoxButtons.OKCancel)
            If result = DialogResult.OK Then

            Else
                Exit Sub
            End If
            ' beDel is set and saved before Delete, so the flag is stored before the row is
            ' removed.
            Tables(e.Form.Name & "_Table1").Current.Item("beDel") = 1
            Tables(e.Form.Name & "_Table1").Current.Save()
            Tables(e.Form.Name & "_Table1").Current.Delete()
        End If
    End Sub

    Public Sub ArpEMy8uvCyQPZYi0(ByVal e As Foxtable.ControlEventArgs)
        Forms("市场管理_完善医院编号").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AUUkBsNDVJxDb1Yxm(ByVal e As Foxtable.ControlEventArgs)
        Dim sYear As Integer = e.Form.Controls("年").value
        Dim sMonth As Integer = e.Form.Controls("月").value
        Dim DateStart As New Date(sYear, sMonth, 1)
        ' Date.DaysInMonth gives the last day: month 2 of a leap year gives 29. A month outside 1
        ' to 12 throws from the Date constructor.
        Dim DateEnd As New Date(sYear, sMonth, Date.DaysInMonth(sYear, sMonth))

        ' The dates are joined into the filter as text, so their format follows the current
        ' culture.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "b.trialEndDate >='" & DateStart & "' and b.trialEndDate <= '" & DateEnd & "'"
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load(True)
    End Sub

    Public Sub Ac79KWtoDzDRNQGVb(ByVal e As Foxtable.ControlEventArgs)

        ' The Static variable keeps its value across calls. On the first call it is Date.MinValue,
        ' so the span is large.
        Static tNow As Date
        Dim tSpan As TimeSpan = Date.Now - tNow
        tNow = Date.Now
        ' tNow is updated on every call, so a click less than 1000 ms after the previous click
        ' returns early.
        If tSpan.TotalMilliseconds < 1000 Then

            Exit Sub
        End If

    End Sub

    Public Sub AwlnIGDvLCq5xgmDe(ByVal e As Foxtable.ControlEventArgs)
        Dim keyword As String = e.Sender.text
        Dim filter As String

        '********定义列名开始********
        Dim columns() As String = {"fullName"}
        '********定义列名结束********
        For Each item As String In columns
            ' filter starts as Nothing, which concatenates as an empty string.
            filter += " or " & item & " like '%" & keyword.Replace("'", "''") & "%'"
        Next item

        ' Trim removes whitespace, then any leading or trailing 'o' and 'r' characters. For
        ' example, " or fullName like '%a%'" becomes " fullName like '%a%'". The trailing quote
        ' stops trimming at the end.
        filter = filter.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filter


    End Sub

    Public Sub AKQuYKHGYaDfe2R22(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub AEwvKKOriAxTnsmUT(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog() = DialogResult.OK Then


            Dim flags As New SaveExcelFlags
            ' Only visible rows are exported, with row numbers and cell styles, into a sheet named
            ' 办事处比较.
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "办事处比较", flags)


            Dim p As New Foxtable.Process
            p.File = sfd.FileName
            ' Starting a process on the saved file opens it with the program associated with .xls.
            p.Start()
        End If
    End Sub

    Public Sub AKEPdir7zgN11FCiQ(ByVal e As Foxtable.ControlEventArgs)
        ' Only the length is checked. Any text other than exactly 11 characters shows the message,
        ' and focus goes back to the field.
        If e.Form.Controls("紧急联系人电话").text.length <> 11 Then
            MessageBox.Show("格式错误")
            e.Form.Controls("紧急联系人电话").Select()
        End If
    End Sub

    Public Sub A3Y1KD5hMAOjSciN8(ByVal e As Foxtable.ControlEventArgs)
        Dim staffId As String = e.Form.Controls("staffId").text
        Dim T1 As Table = Tables(e.Form.Name & "_Table1")

        ' A staff id overrides the other criteria. Without one, a coordinator is required, and a
        ' province of "全部" or blank applies no province condition.
        If staffId <> "" Then
            T1.DataTable.LoadFilter = "员工编号 ='" & e.Form.Controls("staffId").text.Replace("'", "''") & "'"
            T1.DataTable.Load(True)
        Else
            Dim coordinator As String = e.Form.Controls("协调人员").text
            If coordinator = "" Then
                MsgBox("协调人员必选")
                Exit Sub
            End If
            Dim Province As String = e.Form.Controls("省份").text
            If Province = "全部" Or Province = "" Then
                T1.DataTable.LoadFilter = "salesSign = 1 and 职员身份 = '销售' and 协调人员 ='" & coordinator.Replace("'", "''") & "'"
                T1.DataTable.Load(True)
            Else
                T1.DataTable.LoadFilter = "salesSign = 1 and 职员身份 = '销售' and 协调人员 ='" & coordinator.Replace("'", "''") & "' and 省份 = '" & Province.Replace("'", "''") & "'"
                T1.DataTable.Load(True)
            End If
        End If


        ' Every row loaded by the filter above is marked as checked.
        For Each r As Foxtable.Row In T1.Rows
            r.Checked = True
        Next


    End Sub

    Public Sub AV89ffHX756Lsqz2t(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " a.状态 = '待审核' "
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub

    Public Sub Ah04WqrTgxfLSdVvh(ByVal e As Foxtable.ControlEventArgs)
        Dim keyword As String = e.Sender.text
        Dim filter As String

        '********定义列名开始********
        Dim columns() As String = {"belongedCompany", "staffName", "staffId"}
        '********定义列名结束********
        For Each item As String In columns
            ' With three columns the string is " or belongedCompany … or staffName … or staffId
            ' …". Trimming removes only the leading "or", so the inner ors remain.
            filter += " or " & item & " like '%" & keyword.Replace("'", "''") & "%'"
        Next item

        filter = filter.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub A9awY1wpXNNEWly95(ByVal e As Foxtable.ControlEventArgs)
        ' The dropdown is filled from the belongedCompany values of the form's table, with an
        ' empty filter.
        e.Sender.ComboList = Tables(e.Form.Name & "_Table1").DataTable.GetComboListString("belongedCompany", "")


    End Sub

End Module
