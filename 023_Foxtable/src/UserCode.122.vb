' Form and control event handlers that act on grid tables named from the form's name plus
' "_Table1" or "_Table2", on global Vars entries, or on other forms. Several handlers pass data to
' a dialog by writing a Vars entry just before calling Show, and the dialog's own load handler
' reads it back, as AgBQpYlCW1nPLJH6u does with a "year|type" string. Other handlers import Excel
' sheets into tables, rotate a picture, filter or reload grids, and build combo lists of years.
' Option Compare Text makes the = and <> string comparisons below case-insensitive.
Option Compare Text
Imports System.Web
Imports Foxtable
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.IO
Imports C1.C1Excel
Imports Foxtable.Sys
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.Drawing
Imports Microsoft.Office.Interop

Partial Public Module UserCode
    Public Sub A6Y1FjE8lSFixB2GS(ByVal e As Foxtable.ControlEventArgs)

        ' The combo list is whatever the shared function returns for the argument 2024, so the
        ' list format is set by that function.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2024)
    End Sub

    ''' <summary>
    ''' Turns the picture in p1 a quarter turn clockwise by drawing it onto a new bitmap through a
    ''' rotated Graphics transform, then swaps the new bitmap in.
    ''' </summary>
    Public Sub APDbkvCJhpQ9m5l2L(ByVal e As Foxtable.ControlEventArgs)
        Dim p1 As Foxtable.WinForm.PictureBox = e.Form.Controls("p1")
        Dim img1 As Image = p1.Image
        Dim angle As Object = 90
        Dim hu As Double = angle / 180 * Math.PI ' 角度转弧度
        ' The bounding-box size of the rotated image, valid for angles from 0 to 90. At 90 degrees
        ' the cosine is nearly zero and rounds away, so a 200x100 image gives w = 100 and h = 200.
        Dim w As Integer = img1.Width * Math.Cos(hu) + img1.Height * Math.Sin(hu)
        Dim h As Integer = img1.Width * Math.Sin(hu) + img1.Height * Math.Cos(hu)
        ' A 24-bit pixel format has no alpha channel, so any transparency in the source image is
        ' lost.
        Dim bmp = New Bitmap(w, h, Imaging.PixelFormat.Format24bppRgb)
        Dim g = Graphics.FromImage(bmp)
        ' Rotation swings the image into negative x. At 90 degrees, (x, y) maps to (-y, x), so
        ' shifting the origin right by the height moves the drawn range from -100..0 to 0..100 for
        ' a 100-pixel-high image.
        g.TranslateTransform(CSng(img1.Height * Math.Sin(hu)), 0)
        g.RotateTransform(angle)
        g.DrawImage(img1, New Rectangle(0, 0, img1.Width, img1.Height))
        g.Dispose()
        p1.Image = bmp
        ' The old image is disposed only after p1 already shows the new bitmap, so the box never
        ' holds a disposed image.
        img1.Dispose()
    End Sub

#Region "临时托盘入库 - table2_保存单行前(设置商品信息)"
    Public Sub ArToW0hI5lVNyVVF2(ByVal e As Foxtable.ControlEventArgs)

        Dim commodityTable As Foxtable.Table = Tables(e.Form.Name & "_Table2")

        If commodityTable.Current Is Nothing Then
            Exit Sub
        End If

        ' The current row's id is the key of the storage record. The left join still returns that
        ' record when no matching item exists, and beBatch then falls to '否'.
        Dim cInvId As Integer = commodityTable.Current("id")
        Dim cmdText As String = "Select a.*,Case when b.isBatch = 1 Then '是' else '否' end as beBatch,b.alias,b.cInvUnit2Num,b.cInvUnit2,b.physicalType,b.temperatureType,b.specialType from lyg_inventory_storage a left join lyg_inventory_item b on a.cInvId = b.cInvId where a.id =" & cInvId
        Dim commDataTable As Foxtable.DataTable = Functions.Execute("SQLExecuteReader", cmdText)
        If commDataTable.DataRows.Count = 0 Then
            Exit Sub
        End If

        Dim commDataRow As Foxtable.DataRow = commDataTable.Datarows(0)
        ' Each column the query returns, including every column of the storage table, is written
        ' into the current row under the same name.
        For Each col As Foxtable.DataCol In commDataTable.DataCols
            commodityTable.Current(col.Name) = commDataRow(col.Name)
        Next

    End Sub
#End Region

#Region "人力模块 - 编辑科室_新增"
    Public Sub AjYYjxudNNfQ0Nqn5(ByVal e As Foxtable.ControlEventArgs)
        If Not Functions.Execute("ZMQX", "销售协调_市场_市场管理_编辑") Then
            MsgBox("对不起,您没有新增科室的权限")
            Exit Sub
        End If

        Dim currentRow As Foxtable.Row = Tables(e.Form.Name & "_Table1").Current
        If currentRow Is Nothing Then
            MsgBox("未选择医院")
            Exit Sub
        End If

        ' The dialog receives "新增|" followed by the selected hospital's id.
        Vars("窗口传递参数") = "新增|" & currentRow("id")


        ' Hospitals whose full name contains this text open a different add-department form.
        If currentRow("fullName").contains("丝铠") Then
            Forms("市场管理_新增丝铠科室").Show(Int32.MaxValue, Int32.MaxValue)
        Else
            Forms("市场管理_新增科室").Show(Int32.MaxValue, Int32.MaxValue)
        End If

    End Sub
#End Region

#Region "设备资料 - 生成新设备编号_单击"
    Public Sub ARDkebj6b63uQTl0w(ByVal e As Foxtable.ControlEventArgs)

        Dim newDeviceNum As String = e.Form.Controls("newDeviceNum").text
        ' A number is created only once; a non-empty box blocks a second run.
        If newDeviceNum <> "" Then
            MsgBox("已生成编号,无法修改")
            Exit Sub
        End If

        Dim id As Integer = e.Form.Controls("id").value

        ' The record id goes to the numbering dialog through this global.
        Vars("窗口传递参数数字") = id

        Forms("固定资产管理_创建新设备编号").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub
#End Region

#Region "点击搜索上个，下个"
    ''' <summary>
    ''' Selects the next item containing the search text, wrapping to the top. With 5 items, item 3
    ''' selected and only item 1 matching, the first loop checks 4 and fails, then the wrap loop
    ''' checks 0 to 3 and selects 1.
    ''' </summary>
    Public Sub AlphIMcD9VE2di02E(ByVal e As Foxtable.ControlEventArgs)
        Dim clp1 As Foxtable.WinForm.CheckedListBox = e.Form.Controls("显示列表") '框名
        Dim text As String = e.Form.Controls("temp").text.trim()
        If text = "" Then
            MsgBox("输入要检索的内容")
            Exit Sub
        End If
        Dim Index As Integer = clp1.SelectedIndex '获取序列
        For i As Integer = Index + 1 To clp1.Items.Count - 1 '从第I行运行到最后一行
            If clp1.Items(i).ToString.Contains(text) Then
                clp1.SelectedIndex = i
                Exit Sub
            End If
        Next
        ' With nothing selected, Index is -1, the first loop already covered every item, and the
        ' wrap is skipped. If only the selected item matches, the wrap reaches Index and keeps it
        ' selected.
        If Index >= 0 Then
            For i As Integer = 0 To Index '从0行到Index运行
                If clp1.Items(i).ToString.Contains(text) Then
                    clp1.SelectedIndex = i
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

    Public Sub AIN5MC8ff5ruTKEBN(ByVal e As Foxtable.ControlEventArgs)

        Functions.Execute("打开窗口通用方法", "销售模块_库存管理_上传初始库存", 1)
    End Sub

#Region "畅皓_数据导入_导入原始数据 - table1_按钮_单击(表格内多行)"
    Public Sub AQIYBaPmCthK0kNqp(ByVal e As Foxtable.ControlEventArgs)

        Dim planningTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' Rows and columns are cleared before the file dialog opens, so cancelling leaves the grid
        ' empty with no columns.
        planningTable.DataTable.DeleteFor("")

        '删除所有列
        Dim delColumnsList As New List(Of String)
        ' Names are collected first so that columns are not deleted while the Cols collection is
        ' being enumerated.
        For Each delCol As Foxtable.Col In planningTable.Cols
            delColumnsList.Add(delCol.Name)
        Next

        For Each dName In delColumnsList
            planningTable.DataTable.DataCols.Delete(dName)
        Next

        Dim dlg As New OpenFileDialog
        Dim fileName As String
        dlg.Filter = "Excel文件|*.xls;*.xlsx"
        If dlg.ShowDialog = DialogResult.OK Then
            fileName = dlg.FileName
        Else
            Exit Sub
        End If

        Dim tBook As Foxtable.XLS.Book        '定义一个Foxtable的Book对象
        Dim tSheet As Foxtable.XLS.Sheet      '定义一个Foxtable的Sheet对象
        Dim tSheetNum As Integer              '清单所在的Sheet索引号
        Dim tRowNum As Integer                '行号变量
        Dim tColNum As Integer                '列号变量
        Dim maxRows As Integer = 20000        '定义一个最大有效行数变量

        '打开要导入的清单文件
        tBook = New Foxtable.XLS.Book(fileName)

        '设置要导入的表格是Sheets(0)中,如果表格在其它Sheet中,请改变此处
        tSheetNum = 0
        '获取表格Sheet
        tSheet = tBook.Sheets(tSheetNum)

        Dim columnsDic As New Dictionary(Of Integer, String) '存储含有数据的列

        'Excel有效列数 
        tColNum = 0
        Dim colName As String
        Dim dtColsCount As Integer

        ' Header cells in sheet row 0 are read left to right until the first blank. Each one
        ' becomes a text column, up to 51 columns (indexes 0 to 50).
        Do
            colName = tSheet(0, tColNum).Text.Trim()
            If colName = "" Then
                dtColsCount = tColNum
                Exit Do
            Else
                columnsDic.Add(tColNum, colName)
                planningTable.DataTable.DataCols.Add(colName, GetType(String), 100)
            End If

            tColNum = tColNum + 1
        Loop Until tColNum > 50

        'Excel有效行数
        For tRowNum = 1 To maxRows
            '如果某行第一列为空,就认为是结尾行(第一列不定义成有效列,防止有空行的情况)
            If tSheet(tRowNum, 0).Text = "" Then
                ' After this exit, tRowNum is the index of the first blank row, so it equals the
                ' data row count plus one. If data fills rows 1 to 3 and row 4 is blank, tRowNum
                ' is 4 and 3 rows are added. With no blank row up to 20000, it ends at 20001.
                Exit For
            End If
        Next

        '增加有效行行数
        If tRowNum > 1 Then
            planningTable.AddNew(tRowNum - 1)
        Else
            ' A sheet with a blank cell in row 1 leaves only the header columns.
            Exit Sub
        End If


        Dim planningRow As Foxtable.Row
        ' The upper bound is evaluated once, before tRowNum is reset to 1, so it reuses the count.
        ' Sheet row i fills table row i - 1.
        For tRowNum = 1 To (tRowNum - 1)
            planningRow = planningTable.Rows(tRowNum - 1)

            For Each k As Integer In columnsDic.Keys
                planningRow(columnsDic(k)) = tSheet(tRowNum, k).Text
            Next


        Next

    End Sub
#End Region

    Public Sub AbM2dFCrRNbzKs0Uh(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "薪资模块_导入薪资变更", 1)
    End Sub

    Public Sub A176lL35lmELHI7MI(ByVal e As Foxtable.ControlEventArgs)

        ' An empty load filter followed by Load brings every row back from the data source.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

#Region "选择部门_载入(结构列表变动二次载入修正)"
    Public Sub APCQXIDwMoWQvCKtF(ByVal e As Foxtable.ControlEventArgs)
        '设置过滤
        Tables(e.Form.Name & "_Table1").Filter = "职员身份 = '销售'"

        Tables(e.Form.Name & "_Table1").SetColVisibleWidth("一级|-1|二级|-1|三级|-1|四级|-1|五级|-1|六级|-1|七级|-1|员工姓名|-1|员工编号|-1|部门名称|-1|岗位|-1|职位|-1|上级姓名|-1|学历|-1|入职日期|-1|学校|-1|所学专业|-1|通讯电话")
    End Sub
#End Region

#Region "选择部门_按钮_单击(结构列表变动二次载入修正)"
    Public Sub AJJFgbS54vODBkCYw(ByVal e As Foxtable.ControlEventArgs)



        If e.Sender.Text <> "" Then
            ' Single quotes are doubled so a quote in the keyword stays literal inside the filter
            ' expression.
            Dim keyword As String = CStr(e.Sender.Text).Replace("'", "''")
            Tables(e.Form.Name & "_Table1").Filter = "para1 like '%" & keyword & "%' or para2 like '%" & keyword & "%' "
        Else
            ' An empty box sets an always-true filter, replacing any filter the table had and
            ' showing all rows.
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        End If
    End Sub
#End Region

#Region "对账管理_CRM业绩"
    Public Sub AcSug0srtM2Csh4a4(ByVal e As Foxtable.ControlEventArgs)

        Tables(e.Form.Name & "_table1").DataTable.AllowEdit = False
    End Sub
#End Region

    Public Sub AWYCpeHsZchTj75Rk(ByVal e As Foxtable.FormEventArgs)

        '首先清空原有信息
        Vars("窗口传递参数文本") = ""

    End Sub

    Public Sub AhsoYJe5JwqfCAr9U(ByVal e As Foxtable.ControlEventArgs)
        ' Reject drops unsaved edits to the current permission row before the form closes.
        Tables("基础档案_权限目录").Current.Reject()
        e.Form.Close()
    End Sub

#Region "客户档案选择文档"
    Public Sub AGj0x0fF50UMHbf3S(ByVal e As Foxtable.ControlEventArgs)

        If e.Form.Controls("ListBox1").SelectedItem Is Nothing Then
            Return
        End If

        Dim p As New Process

        ' The selected item's text is appended to a fixed web folder path, and Start opens the
        ' result.
        p.File = "http://www.docs-server.example/WEB2015/sysfile/客户档案/" & e.Form.Controls("ListBox1").SelectedItem
        p.Start()
    End Sub
#End Region

    ''' <summary>
    ''' Reads "year|type" from the Vars entry. For example, "2024|畅皓" gives planYear 2024 and the
    ''' source form 销量计划数_畅皓.
    ''' </summary>
    Public Sub AgBQpYlCW1nPLJH6u(ByVal e As Foxtable.FormEventArgs)
        Dim formName As String = Nothing
        Dim drugType As String
        Dim planYear As Integer
        Dim param As String = Vars("窗口传递参数文本")
        drugType = param.Split("|"c)(1)
        planYear = param.Split("|"c)(0)
        If drugType = "畅迪" Then
            formName = "销量计划数"
        ElseIf drugType = "畅皓" Then
            formName = "销量计划数_畅皓"
        ElseIf drugType = "点刺" Then
            formName = "销量计划数_点刺"
        End If

        ' Staff and hospital details come from the current row of the source form's table, so that
        ' form must be open.
        If Not Forms(formName).Opened Then
            MsgBox("错误")
            e.Form.Close()
            Exit Sub
        End If

        e.Form.Controls("planYear").value = planYear
        e.Form.Controls("drugType").text = drugType
        e.Form.Controls("原员工编号").text = Tables(formName & "_Table1").Current("staffId")
        e.Form.Controls("原员工姓名").text = Tables(formName & "_Table1").Current("staffName")
        ' For 点刺 only the hospital is shown; other types show "hospital:office".
        If drugType = "点刺" Then
            e.Form.Controls("Label3").text = Tables(formName & "_Table1").Current("hospitalName")
        Else
            e.Form.Controls("Label3").text = Tables(formName & "_Table1").Current("hospitalName") & ":" & Tables(formName & "_Table1").Current("officeName")
        End If
    End Sub

    Public Sub AobYpl0k0MYnqzXog(ByVal e As Foxtable.ControlEventArgs)
        Dim yearList As String
        Dim thisYear As Integer = Now.Year
        yearList = ""
        Dim y As Integer
        ' Counts down from the current year to 2023, putting "|" before each year. In 2025 this
        ' gives "|2025|2024|2023".
        For y = Now.Year To 2023 Step -1
            yearList = yearList & "|" & y
        Next
        e.Sender.ComboList = yearList
    End Sub

    Public Sub A4LS2FD1Ns7RzGyAS(ByVal e As Foxtable.ControlEventArgs)
        If Not CBool(Functions.Execute("ZMQX", "【销售专用_文档_脱敏健康频道_编辑】")) Then
            MsgBox("你没有编辑权限")
            Exit Sub
        End If

        ' Id 0 and the mode 新增 tell the edit dialog to create a new question.
        Vars("窗口传递参数") = "0|新增"
        Forms("脱敏健康频道常见问题_编辑问题").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub ARjwKEKYNdno8uEXC(ByVal e As Foxtable.ControlEventArgs)
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
        ' The row is only deleted in the grid here; nothing in this handler saves it.
        Tables(e.Form.Name & "_Table1").Current.Delete()
    End Sub

    Public Sub A8nByE9mkymCuwX41(ByVal e As Foxtable.ControlEventArgs)
        ' Empties and reloads the staging table, merges Sheet1 of each chosen file into it, blanks
        ' four match-result columns, and saves. The save also runs when the dialog is cancelled.
        DataTables("流向明细导入内部表").DeleteFor("  ")
        DataTables("流向明细导入内部表").Load(True, Nothing)
        Dim dlg As New OpenFileDialog
        dlg.Filter = "Excel文件|*.xls;*.XLSX"
        dlg.Multiselect = True
        Dim fileName As String
        Dim mg As Foxtable.Merger
        Dim dr As Foxtable.DataRow
        If dlg.ShowDialog = DialogResult.OK Then
            For Each fileName In dlg.FileNames
                mg = New Foxtable.Merger
                mg.SourcePath = fileName
                ' The case-insensitive match sends both .xlsx and .XLSX files to the Excel2007
                ' format; every other file uses the older format.
                If fileName.IndexOf(".xlsx", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    mg.Format = "Excel2007"
                Else
                    mg.Format = "Excel"
                End If
                mg.SourceTableName = "Sheet1$"
                mg.DataTableName = "流向明细导入内部表"
                mg.Merge()
            Next
        End If

        ' Match results are blanked on every row so that later matching starts from empty values.
        For Each dr In DataTables("流向明细导入内部表").DataRows
            dr("客户匹配结果") = ""
            dr("三级分销匹配结果") = ""
            dr("是否可导入") = ""
            dr("返利匹配结果") = ""
        Next
        DataTables("流向明细导入内部表").Save()
    End Sub

    Public Sub ANhPcSky4BlL7X9jT(ByVal e As Foxtable.FormEventArgs)
        Dim salaryDate As Date = Functions.Execute("返回当前薪资年月")
        Dim salaryMonth As Integer
        Dim salaryTable As Foxtable.Table
        Dim salaryYear As Integer = salaryDate.Year
        salaryMonth = salaryDate.Month
        e.Form.Controls("belongedYear").value = salaryYear
        e.Form.Controls("belongedMonth").value = salaryMonth

        salaryTable = Tables(e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", salaryTable.Name)
        ' The first two columns stay fixed while the grid scrolls horizontally.
        salaryTable.Cols.Frozen = 2

        ' Named styles are registered for the table; cells or rows take these colours when code
        ' elsewhere applies the style by name.
        salaryTable.DataTable.AddUserStyle("新入职", Color.Lime, Color.Black)
        salaryTable.DataTable.AddUserStyle("离职", Color.Red, Color.Black)
        salaryTable.DataTable.AddUserStyle("离职结算", Color.Red, Color.Black)
        salaryTable.DataTable.AddUserStyle("入离职", Color.Red, Color.Black)
        salaryTable.DataTable.AddUserStyle("假期", Color.Orange, Color.Black)
        salaryTable.DataTable.AddUserStyle("产假", Color.Yellow, Color.Black)
        salaryTable.DataTable.AddUserStyle("暂缓", Color.Red, Color.Black)
        salaryTable.DataTable.AddUserStyle("不满勤", Color.Orange, Color.Black)
        salaryTable.DataTable.AddUserStyle("超勤", Color.Yellow, Color.Black)
        salaryTable.DataTable.AddUserStyle("可双击", Color.Orange, Color.Black)
        salaryTable.DataTable.AddUserStyle("已锁定", Color.Pink, Color.Black)
        salaryTable.DataTable.AddUserStyle("大于零", Color.Lime, Color.Black)
        salaryTable.DataTable.AddUserStyle("白色字体", Color.White, Color.White)
        salaryTable.DataTable.AddUserStyle("红色底", Color.Red, Color.Black)

        ' Passes the first and last day of the salary month. For February 2024 that is 2024-02-01
        ' to 2024-02-29, and the result becomes the required attendance days.
        e.Form.Controls("应出勤天数").value = Functions.Execute("工作日天数计算", New Date(salaryYear, salaryMonth, 1), New Date(salaryYear, salaryMonth, Date.DaysInMonth(salaryYear, salaryMonth)))
    End Sub

    Public Sub AmsV3HNk6sEQ4M7yf(ByVal e As Foxtable.FormEventArgs)
        ' Copies category fields from the current row of the archive grid, so that grid must have
        ' a current row.
        e.Form.Controls("类名").text = Tables("行政模块_档案管理_table2").Current("类名")
        e.Form.Controls("一类名称").text = Tables("行政模块_档案管理_table2").Current("一类名称")
        e.Form.Controls("一类编号").text = Tables("行政模块_档案管理_table2").Current("一类编号")
    End Sub

    Public Sub AgOGSiAMUOqQ100Bu(ByVal e As Foxtable.FormEventArgs)
        Dim tbl As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' The alias "a." means the table's load query names its source a. Only rows with a wId
        ' that are not marked deleted are loaded.
        tbl.DataTable.LoadFilter = "a.wId is not null and beDel = 0 "
        tbl.DataTable.Load(True, Nothing)
    End Sub

End Module
