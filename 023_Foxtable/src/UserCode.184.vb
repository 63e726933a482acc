' Event handlers for Foxtable forms that open other windows, load or filter grid tables and pass
' values between forms. Most handlers find their grid as the form's name plus "_Table1" or
' "_Table2", so renaming a form breaks that lookup. Values travel between forms through
' OO_00oOO.Vars entries, and heavier work is handed to named functions through
' OO_00oOO.Functions.Execute. Option Compare Text makes string "=" and "<>" checks here
' case-insensitive, but List.Contains still compares exactly.
Option Compare Text
Imports Foxtable
Imports System
Imports System.IO
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Collections.Generic

Partial Public Module UserCode

    Public Sub AWEfViWx5smq9kkHE(ByVal e As Foxtable.ControlEventArgs)
        ' Builds a title of the form "<sender text>-<staff name>-<today>". Now.Date is converted
        ' to text with the current culture's date format.
        e.Form.Controls("title").text = e.Sender.text & "-" & e.Form.Controls("staffName").text & "-" & Now.Date


    End Sub

    Public Sub AbOjnd8OS2i7KqRDo(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Functions.Execute("打开窗口通用方法", "招聘模块_面试管理", 1)

    End Sub
    Public Sub ALKWKitLfGdacaBTv(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button3").performClick()

    End Sub

    Public Sub Am64bGMwqfrs9FDKq(ByVal e As Foxtable.ControlEventArgs)
        System.Windows.Forms.Application.DoEvents()
        e.Form.Controls("button13").performClick()

    End Sub

    Public Sub AZiwA8naRUYUzexCA(ByVal e As Foxtable.FormEventArgs)

        Dim mainFormName As String = "个人模块_我的考评_年度考评编辑"

        '当母窗口没有打开时候
        If Not OO_00oOO.Forms(mainFormName).Opened Then
            MsgBox("错误,请联系系统管理员")
            Exit Sub
        End If

        ' Each name serves both as a control on this form and as a column of the parent's current
        ' row, so the two must stay spelled alike.
        Dim ColNameArray As String() = {"mainObject", "contributions", "completion", "remark"}


        For Each ColName As String In ColNameArray

            e.Form.Controls(ColName).text = OO_00oOO.Tables(mainFormName & "_table3").Current(ColName)

        Next


    End Sub
    Public Sub AbqjV34HIShewtoGD(ByVal e As Foxtable.ControlEventArgs)

        ' Returns early when there is no current row or it is already the last row. With 5 rows,
        ' positions 0 to 3 can advance, and position 4 stops here.
        If OO_00oOO.Tables(e.Form.Name & "_Table1").Current Is Nothing OrElse OO_00oOO.Tables(e.Form.Name & "_Table1").Position >= OO_00oOO.Tables(e.Form.Name & "_Table1").Rows.Count - 1 Then Exit Sub
        ' Moves the current row one place down, then saves it.
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Move(OO_00oOO.Tables(e.Form.Name & "_Table1").Position + 1)
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Save()
    End Sub
    Public Sub AiDhK1Y8VMvbvyxbK(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("商务模块_流向管理_公司发货数据清洗").Open(2147483647, 2147483647)

    End Sub


    Public Sub AvSq8UBB5TWTe5dxG(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")

        ' Clears all rows and then every column, so the grid takes its shape from the chosen
        ' workbook alone.
        t.DataTable.DeleteFor("")

        ' Names are copied to a list first because deleting columns while looping over t.Cols
        ' would change the collection being looped over.
        Dim colListOri As New List(Of String)
        For Each c As Col In t.Cols

            colListOri.Add(c.Name)

        Next

        For Each colname As String In colListOri
            t.DataTable.DataCols.Delete(colname)
        Next

        Dim filePath As String
        Dim openDialog As New OpenFileDialog
        openDialog.Filter = "Excel文件|*.xls;*.xlsx"
        If openDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            filePath = openDialog.FileName
        Else

            Exit Sub

        End If

        Dim rInt As Integer

        Dim rowRangeInt As Integer = 20000

        Dim colInt As Integer

        Dim book As New Foxtable.XLS.Book(filePath)
        Dim sheetInt As Integer = 0

        Dim sheet As Foxtable.XLS.Sheet = book.Sheets(sheetInt)

        Dim colEndInt As Integer
        Dim colValueStr As String
        Dim colNameDict As New Dictionary(Of Integer, String)
        ' Row 0 of the first sheet is the header. Scanning stops at the first blank cell, with at
        ' most 51 columns (indexes 0 to 50), and each header becomes a text column of length 100.
        For colInt = 0 To 50
            colValueStr = sheet(0, colInt).Text.Trim

            If colValueStr = "" Then
                colEndInt = colInt
                Exit For
            End If

            colNameDict.Add(colInt, colValueStr)
            t.DataTable.DataCols.Add(colValueStr, GetType(System.String), 100)
        Next

        ' Counts data rows by looking for the first blank cell in column 0. If rows 1 to 3 hold
        ' data and row 4 is blank, rInt ends at 4. If no blank is found within 20000 rows, rInt
        ' ends at 20001.
        For rInt = 1 To rowRangeInt
            If sheet(rInt, 0).Text = "" Then
                Exit For
            End If
        Next

        ' rInt - 1 is the number of data rows. A sheet with only a header gives rInt = 1 and
        ' nothing is added.
        If rInt > 1 Then
            t.AddNew(rInt - 1)
        Else

            Exit Sub

        End If

        Dim rInt2 As Integer


        For rInt2 = 1 To rInt - 1
            ' Sheet row rInt2 fills grid row rInt2 - 1 because the sheet's header row has no grid
            ' row.
            With t.Rows(rInt2 - 1)
                For Each colKey As Integer In colNameDict.Keys
                    .Item(colNameDict(colKey)) = sheet(rInt2, colKey).Text

                Next
            End With
        Next

        ' Headers whose text exactly matches one of these names get a lime header cell.
        Dim changeColNames As New List(Of String)(New String() {"员工编号", "员工姓名", "生效日期", "年", "月", "变更类型", "调整后基本工资", "调整后合同工资", "调整后津贴"})

        For Each c As Col In t.Cols
            If changeColNames.Contains(c.Name) Then
                t.SetHeaderCellBackColor(c.Name, Color.Lime, 0)
            End If
        Next


    End Sub
    Public Sub AIawd3ozYy4OWXhOU(ByVal e As Foxtable.ControlEventArgs)

        ' Clears the load filter so that Load(True, Nothing) brings back all rows, sorted by 工号 in
        ' descending order.
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 工号 desc "
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load(True, Nothing)

    End Sub

    Public Sub AcM2KgVZrqb84gfbh(ByVal e As Foxtable.ControlEventArgs)

        ' These Vars are written before the picker form is shown. The source fields 员工编号|员工姓名 pair
        ' by position with the controls staffId|staffName.
        OO_00oOO.Vars("窗口传递人员字段") = "员工编号,员工姓名"
        OO_00oOO.Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        OO_00oOO.Vars("窗口传递人员字段条件") = " 职员身份='非销售' and 雇佣状态='在职' "
        OO_00oOO.Vars("通用模块_传递窗口名称") = e.Form.Name
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "staffId|staffName"
        OO_00oOO.Forms("通用模块_人员信息_全自定义查询").Show(2147483647, 2147483647)

    End Sub

    Public Sub A1qbV7d87AripdKZw(ByVal e As Foxtable.FormEventArgs)

        Dim fileName As String = OO_00oOO.Vars("窗口传递参数文本")
        ' The text passed in through Vars sets both the table_name control and the window caption.
        e.Form.Controls("table_name").text = fileName
        e.Form.Text = "导入" & fileName & "数据"
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Public Sub AygkzE8NB56M8QaFw(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()

    End Sub
    Public Sub ARgvUY1Z6pYvI5bMo(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("id").value = OO_00oOO.Vars("窗口传递参数数字")

        Dim tbl As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")

        ' The table's name, not the table itself, is passed to the header function.
        OO_00oOO.Functions.Execute("表头中文化函数", tbl.Name)

    End Sub

    Public Sub ArGE2VWW656q6dGVe(ByVal e As Foxtable.ControlEventArgs)
        ' The function's result is converted with CBool, so it must return a value that can be
        ' read as a Boolean.
        If Not CBool(OO_00oOO.Functions.Execute("是否固定资产保管人")) Then
            MsgBox("仅保管人有权限新增")
            Exit Sub
        End If

        OO_00oOO.Forms("固定资产管理_保管人新增固定资产").Show(2147483647, 2147483647)

    End Sub
    Public Sub ATzCpqXh4y3WKdwsn(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ComboList = OO_00oOO.Functions.Execute("获取下拉有效年", 2018)
    End Sub
    Public Sub ALFHh9NNgcbKANwSB(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("id").value = OO_00oOO.Vars("窗口传递参数数字")

    End Sub

    Public Sub AnUmmBUYOfRLMyrsN(ByVal e As Foxtable.FormEventArgs)
        ' A passed number of 0 is treated as "no record": a message is shown and the form closes
        ' before id is set.
        If OO_00oOO.Vars("窗口传递参数数字") = 0 Then
            System.Windows.Forms.MessageBox.Show("找不到对应的数据！")
            e.Form.Close()
            Exit Sub
        End If

        e.Form.Controls("id").Value = OO_00oOO.Vars("窗口传递参数数字")
    End Sub
    Public Sub APwxq48RBJ9N6K0Db(ByVal e As Foxtable.ControlEventArgs)
        Dim d As New SaveFileDialog
        d.Filter = "Excel文件|*.xls"
        If d.ShowDialog() = DialogResult.OK Then
            ' Only visible rows are exported, with row numbers and cell styles. The saved file is
            ' then opened with its associated program.
            Dim Flags As Foxtable.SaveExcelFlags = New Foxtable.SaveExcelFlags
            Flags.RowNumber = True
            Flags.CellStyle = True
            Flags.VisibleOnly = True
            OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(d.FileName, "Sheet1", Flags)

            Dim pr As Foxtable.Process = New Foxtable.Process
            pr.File = d.FileName
            pr.Start()

        End If
    End Sub

    Public Sub AVE0f702Vdg8e3RiA(ByVal e As Foxtable.ControlEventArgs)

        Dim mResult As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show("是否确认?", "确认", System.Windows.Forms.MessageBoxButtons.OKCancel)

        If Not mResult = System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        Dim id As Integer = e.Form.Controls("id").value
        Dim status As String = "已发送第三方"

        Dim json As Newtonsoft.Json.Linq.JObject
        ' The function returns a JSON string. A "code" of 0 means failure and its "error" text is
        ' shown. Any other code triggers button3 on this form.
        json = Newtonsoft.Json.Linq.JObject.Parse(OO_00oOO.Functions.Execute("社保减员", id, status))
        If CInt(json("code")) = 0 Then
            MsgBox(json("error"))
        Else
            e.Form.Controls("button3").performClick()
        End If
    End Sub

    Public Sub AQJ7lbsTqgKOTa7V6(ByVal e As Foxtable.ControlEventArgs)
        ' The ZMQX result decides whether the subsidy window opens or the no-permission message is
        ' shown.
        If OO_00oOO.Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
            OO_00oOO.Functions.Execute("打开窗口通用方法", "薪资模块_补贴管理", 1)
        Else
            MsgBox("你没有权限")
        End If
    End Sub
    Public Sub AH3jze7i0bYHr1vIg(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AarDWDRUYm5kv9eMF(ByVal e As Foxtable.ControlEventArgs)

    End Sub
    Public Sub AbhBvrdiDPzBU80T2(ByVal e As Foxtable.ControlEventArgs)

        Dim filterStr As String
        Dim operateType As String = e.Form.Controls("operateType").text
        Dim detail As String = e.Form.Controls("keys").text
        Dim tableOperate As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")

        ' An empty operateType leaves filterStr as Nothing. Under text comparison Nothing = "" is
        ' True, so the keyword branch below still treats it as empty.
        If operateType = "" Then

        ElseIf operateType = "全部" Then

            filterStr = ""

        Else

            ' Single quotes are doubled so the typed value cannot end the filter's string literal
            ' early.
            filterStr = "operateType = '" & operateType.Replace("'", "''") & "'"

        End If

        If detail <> "" Then
            detail = detail.Replace("'", "''")
            If filterStr = "" Then
                ' With operateType "登录" and the keyword "张", the filter becomes operateType = '登录'
                ' and (operateDetail like '%张%' or createStaffName like '%张%').
                filterStr = "operateDetail like '%" & detail & "%' or createStaffName like '%" & detail & "%'"
            Else
                filterStr = filterStr & " and (operateDetail like '%" & detail & "%' or createStaffName like '%" & detail & "%')"
            End If
        End If

        tableOperate.Filter = filterStr

    End Sub

    Public Sub AQBZzpU1RDklIZsyL(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ComboList = OO_00oOO.Functions.Execute("获取下拉有效年", 2018)
    End Sub

    Public Sub ALDAukTN39PxNnU5i(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub AQIaIHLTMOQkVXFcn(ByVal e As Foxtable.ControlEventArgs)
        Dim table2 As Table = OO_00oOO.Tables(e.Form.Name & "_Table2")

        If table2.Current Is Nothing Then
            MsgBox("请先选中要删除的匹配关系")
            Exit Sub
        End If

        Dim mResult As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show("是否确认删除?", "确认", System.Windows.Forms.MessageBoxButtons.OKCancel)

        If Not mResult = System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' Both ids are read before the row is deleted, because the current row is gone after
        ' Delete.
        Dim id As Integer = table2.Current("id")
        Dim storageId As Integer = table2.Current("storageId")

        OO_00oOO.Functions.Execute("畅皓进销存删除市场匹配", id)
        ' The remaining link count for the storage is fetched after the match is removed and is
        ' shown in storageType.
        e.Form.Controls("storageType").text = OO_00oOO.Functions.Execute("畅皓进销存检测库存关联医院数", storageId)

        table2.Current.Delete()


    End Sub

    Public Sub AizCuDgOEU8A7KVBA(ByVal e As Foxtable.ControlEventArgs)


        Dim tbl As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")

        ' The column is added only on the first run. Later runs overwrite its values.
        If Not tbl.Cols.Contains("在职时长") Then
            tbl.DataTable.DataCols.Add("在职时长", GetType(System.Double))
        End If


        For Each r As Row In tbl.Rows
            Dim d1 As Date = r("入职日期")
            Dim d2 As Date = r("离职日期")

            ' The Else belongs to the inner If. A leave date before 1990 counts as missing. A 离职
            ' record that joined before 2020 then gets a length of zero, and every other such
            ' record is measured up to now.
            If d2 < #1/1/1990# Then If r("雇佣状态") = "离职" And d1 < #1/1/2020# Then d2 = d1 Else d2 = Now

            Dim span As TimeSpan = d2 - d1

            ' Length in years is whole days divided by 365. For example, 730 days gives 2.0 and
            ' 500 days gives about 1.37.
            r("在职时长") = span.Days / 365
        Next


    End Sub

    Public Sub AXaUFKrgEdySOA0MH(ByVal e As Foxtable.ControlEventArgs)
        ' Time keeps its value between calls. It starts at DateTime.MinValue, so the first click
        ' always passes, and any click within 1000 ms of the previous one does nothing.
        Static Time As DateTime
        Dim TS As TimeSpan = DateTime.Now - Time
        Time = DateTime.Now
        If TS.TotalMilliseconds >= 1000 Then
            OO_00oOO.Functions.Execute("打开窗口通用方法", "系统_账号密码管理_日常盘点", 2)
        End If
    End Sub

    Public Sub A7AakV2mrpwsGPcOt(ByVal e As Foxtable.FormEventArgs)
        ' The passed text must hold at least two "|"-separated parts, year first and month second,
        ' or the index (1) lookup fails.
        e.Form.Controls("saleYear").value = OO_00oOO.Vars("窗口传递参数文本").split("|")(0)
        e.Form.Controls("saleMonth").value = OO_00oOO.Vars("窗口传递参数文本").split("|")(1)

        Dim tbRelatedStorage As Table = OO_00oOO.Tables(e.Form.Name & "_Table2")
        Dim tbStorageFlow As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")

        OO_00oOO.Functions.Execute("表头中文化函数", tbStorageFlow.Name)

        ' Both grids start empty each time the form opens.
        tbRelatedStorage.DataTable.DataRows.Clear(True)
        tbStorageFlow.DataTable.DataRows.Clear(True)

        ' Registers the "匹配失败" style on the flow table (red, black) so that rows can be styled
        ' with it.
        tbStorageFlow.DataTable.AddUserStyle("匹配失败", Color.Red, Color.Black)


    End Sub

    Public Sub AmQZvEHfx3vz6UHlk(ByVal e As Foxtable.ControlEventArgs)
        Dim ctrl As Foxtable.WinForm.Control = e.Sender

        If TypeOf ctrl Is Foxtable.WinForm.Button Then

            ' Only Button senders are timed. The static timestamp is shared by every button that
            ' uses this handler.
            Static Time As DateTime

            Dim TS As TimeSpan = DateTime.Now - Time

            Time = DateTime.Now

            If TS.TotalMilliseconds < 1000 Then
                Exit Sub
            End If

        End If

    End Sub

End Module
