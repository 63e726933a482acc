' Event handlers for Foxtable forms and controls. One form-load handler reads the shared
' Vars("窗口传递参数文本") value, and another handler sets that key before it opens a form. One handler
' writes edited expense fields back to another table's current row and saves it. One rebuilds a
' table from the first sheet of an Excel file. Option Compare Text makes the string equality tests
' below case-insensitive, including status and button-caption checks.
Option Compare Text
Imports Foxtable
Imports Foxtable.OO_00oOO

Partial Module UserCode
    Public Sub AoR9leI1q4Tp9PV7e(ByVal e As Foxtable.FormEventArgs)
        '================= Code Written By Hand ==================
        If Vars("窗口传递参数文本") = "" Then
            MessageBox.Show("参数错误！")
            e.Form.Close()
            Exit Sub
        End If
        ' The value goes into "batch" before 刷新 is clicked, so that button's handler sees it. The
        ' header function then runs on both tables, which are named after this form.
        e.Form.Controls("batch").Value = Vars("窗口传递参数文本")
        e.Form.Controls("刷新").PerformClick()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table2")
    End Sub
    Public Sub AtlywMrFLGeMRMBXe(ByVal e As Foxtable.FormEventArgs)
        '================= Code Written By Hand ==================
        Dim isAllSend = True
        ' Scans every row without stopping early; one row still marked 未发送 is enough to ask for
        ' confirmation.
        For Each item In Tables(e.Form.Name & "_Table1").Rows
            If item.Item("status") = "未发送" Then
                isAllSend = False
            End If
        Next
        If Not isAllSend Then
            Dim dr As DialogResult
            dr = MessageBox.Show("存在未发送的邮件，确认关闭窗口吗？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dr = DialogResult.Yes Then
            Else
                ' Cancelling the close event keeps the form open; answering Yes falls through and
                ' lets the close go ahead.
                e.Cancel = True
                Return
            End If
        End If

    End Sub
    Public Sub Ah00AV0bNtGMrbtib(ByVal e As Foxtable.ControlEventArgs)
        '================= Code Written By Hand ==================
        e.Form.Controls("归零").performClick()
    End Sub
    Public Sub AtoVqcvrSe4WuSdbu(ByVal e As Foxtable.ControlEventArgs)
        '================= Code Written By Hand ==================
        e.Sender.Value = Functions.Execute("姓名预处理", e.Sender.Value)
    End Sub
    Public Sub AFnLXl5QXYNsI8jiU(ByVal e As Foxtable.ControlEventArgs)
        '================= Code Written By Hand ==================
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2018)
    End Sub
    Public Sub AqkNXrL6XRNoPHIGX(ByVal e As Foxtable.ControlEventArgs)
        '================= Code Written By Hand ==================
        Dim t As Table
        Dim col As String
        Dim c As WinForm.ComboBox
        ' The target table is named by the "tableName" control. A column that is neither numeric,
        ' date nor string leaves the previous ComboList in place, though the text is still
        ' cleared.
        t = Tables(e.Form.Controls("tableName").text)
        col = e.Sender.text
        c = e.Form.Controls("fieldCondition")
        If t.Cols(col).IsNumeric Or t.Cols(col).IsDate Then
            c.ComboList = "大于|大于等于|等于|小于等于|小于"
        ElseIf t.Cols(col).IsString Then
            c.ComboList = "等于|包含"
        End If
        ' Clearing the text stops an old condition, such as 包含, staying selected after a switch to
        ' a numeric column.
        c.Text = ""
    End Sub
    Public Sub AH7AGJgUXXwlfZjKR(ByVal e As Foxtable.ControlEventArgs)
        '================= Code Written By Hand ==================
        If e.Form.Controls("市内交通标准").value + e.Form.Controls("电话费标准").value <= 0 Then
            MessageBox.Show("市内交通标准和电话费标准未填写!")
            exit sub
        end if
        ' Each following line copies the form control of the same name into the current row of the
        ' list table, marking the row's 来源 as 新版本.
        tables("G销售协调_W费用管理_Table1").current("来源") = "新版本"
        Tables("G销售协调_W费用管理_Table1").Current("区域") = e.Form.Controls("区域").text
        Tables("G销售协调_W费用管理_Table1").Current("城市") = e.Form.Controls("城市").text
        Tables("G销售协调_W费用管理_Table1").Current("编号") = e.Form.Controls("编号").text
        Tables("G销售协调_W费用管理_Table1").Current("当月上班天数") = e.Form.Controls("当月上班天数").value
        Tables("G销售协调_W费用管理_Table1").Current("当月工作日天数") = e.Form.Controls("当月工作日天数").value
        Tables("G销售协调_W费用管理_Table1").Current("实际报销年份") = e.Form.Controls("实际报销年份").value
        Tables("G销售协调_W费用管理_Table1").Current("实际报销月份") = e.Form.Controls("实际报销月份").value
        Tables("G销售协调_W费用管理_Table1").Current("办事处名称") = e.Form.Controls("办事处名称").value
        Tables("G销售协调_W费用管理_Table1").Current("维护费_办事处房租") = e.Form.Controls("维护费_办事处房租").value
        Tables("G销售协调_W费用管理_Table1").Current("维护费_办事处押金") = e.Form.Controls("维护费_办事处押金").value
        Tables("G销售协调_W费用管理_Table1").Current("维护费_办事处其他费用") = e.Form.Controls("维护费_办事处其他费用").value
        Tables("G销售协调_W费用管理_Table1").Current("维护费_特殊") = e.Form.Controls("维护费_特殊").value
        Tables("G销售协调_W费用管理_Table1").Current("培训费用") = e.Form.Controls("培训费用").value
        Tables("G销售协调_W费用管理_Table1").Current("差旅费") = e.Form.Controls("差旅费").value
        Tables("G销售协调_W费用管理_Table1").Current("市内交通") = e.Form.Controls("市内交通").value
        Tables("G销售协调_W费用管理_Table1").Current("电话费") = e.Form.Controls("电话费").value
        Tables("G销售协调_W费用管理_Table1").Current("市内交通标准") = e.Form.Controls("市内交通标准").value
        Tables("G销售协调_W费用管理_Table1").Current("电话费标准") = e.Form.Controls("电话费标准").value
        Tables("G销售协调_W费用管理_Table1").Current("餐费补助") = e.Form.Controls("餐费补助").value
        Tables("G销售协调_W费用管理_Table1").Current("维护费_市场维护费") = e.Form.Controls("维护费_市场维护费").value
        Tables("G销售协调_W费用管理_Table1").Current("非凭卡消费金额") = e.Form.Controls("非凭卡消费金额").value
        Tables("G销售协调_W费用管理_Table1").Current("百分比") = e.Form.Controls("百分比").value
        Tables("G销售协调_W费用管理_Table1").Current("其他") = e.Form.Controls("其他").value
        Tables("G销售协调_W费用管理_Table1").Current("合计") = e.Form.Controls("合计").value
        Tables("G销售协调_W费用管理_Table1").Current("上月扣款") = e.Form.Controls("上月扣款").value
        Tables("G销售协调_W费用管理_Table1").Current("原报销金额") = e.Form.Controls("原报销金额").value
        Tables("G销售协调_W费用管理_Table1").Current("原始凭据张数") = e.Form.Controls("原始凭据张数").value
        Tables("G销售协调_W费用管理_Table1").Current("销售协调专员备注") = e.Form.Controls("销售协调专员备注").value
        Tables("G销售协调_W费用管理_Table1").Current("XX费") = e.Form.Controls("XX费").value
        Tables("G销售协调_W费用管理_Table1").Current("一级营销中心审核金额") = e.Form.Controls("一级营销中心审核金额").value
        Tables("G销售协调_W费用管理_Table1").Current("营销中心备注") = e.Form.Controls("营销中心备注").value
        Tables("G销售协调_W费用管理_Table1").Current("审核专员备注") = e.Form.Controls("审核专员备注").value
        Tables("G销售协调_W费用管理_Table1").Current("财务专员扣款") = e.Form.Controls("财务专员扣款").value
        Tables("G销售协调_W费用管理_Table1").Current("二级财务专员审核金额") = e.Form.Controls("二级财务专员审核金额").value
        Tables("G销售协调_W费用管理_Table1").Current("财务专员备注") = e.Form.Controls("财务专员备注").value
        Tables("G销售协调_W费用管理_Table1").Current("财务主管扣款") = e.Form.Controls("财务主管扣款").value
        Tables("G销售协调_W费用管理_Table1").Current("三级财务主管审核金额") = e.Form.Controls("三级财务主管审核金额").value
        Tables("G销售协调_W费用管理_Table1").Current("财务主管备注") = e.Form.Controls("财务主管备注").value
        Tables("G销售协调_W费用管理_Table1").Current("出纳实际支付金额") = e.Form.Controls("出纳实际支付金额").value
        ' The edited current row is saved first, then the separate 编辑 table is saved; only then
        ' does the form report success and close.
        tables("G销售协调_W费用管理_Table1").Current.save
        Tables("G销售协调_W费用管理_编辑_Table1").save
        MessageBox.Show("成功提交修改!")
        e.Form.Close()
    End Sub
    Public Sub AESuLamh0nTmdUy0J(ByVal e As Foxtable.ControlEventArgs)
        '================= Code Written By Hand ==================
        e.Form.Controls("筛选").PerformClick()
    End Sub
    Public Sub AjuXrOUnS8Xhbm1Bw(ByVal e As Foxtable.ControlEventArgs)
        '================= Code Written By Hand ==================
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            Vars("窗口传递参数文本") = "销售应届生录用通知模板"
            Forms("通用邮件模板新").Show(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("您没有权限")
        End If
    End Sub
    Public Sub ACtrTigmz4sT7LPgi(ByVal e As Foxtable.ControlMouseEventArgs)
        '================= Code Written By Hand ==================
        e.Sender.Basecontrol.ContextMenu = New ContextMenu
        e.Sender.BaseControl.ShortcutsEnabled = False
    End Sub
    Public Sub AvXKCSU9R395mF6k3(ByVal e As Foxtable.FormEventArgs)
        '================= Code Written By Hand ==================
        DataTables("招聘培训_岗位名称").LoadFilter = ""
        DataTables("招聘培训_岗位名称").Load()
    End Sub
    Public Sub AxnGMrXI6Rh0glMbD(ByVal e As Foxtable.ControlEventArgs)
        '================= Code Written By Hand ==================
        Dim t As Table
        t = Tables(e.Form.Name & "_Table1")
        ' All rows and then all columns are removed. Column names are gathered into a list first,
        ' because deleting while enumerating t.Cols would change the collection being looped over.
        t.DataTable.DeleteFor()
        Dim colList As New List(Of String)
        For Each c As Col In t.Cols
            colList.Add(c.Name)
        Next
        For Each str As String In colList
            t.DataTable.DataCols.Delete(str)
        Next

        '调用FileDialog控件
        Dim fileDialog As New OpenFileDialog
        '设置文件名过滤
        fileDialog.Filter = "Excel文件|*.xls;*.xlsx"
        Dim FileName As String
        If fileDialog.ShowDialog() = DialogResult.OK Then
            '获取用户选择的文件路径
            FileName = fileDialog.FileName
        Else
            ' Cancelling the dialog leaves Table1 already emptied of rows and columns.
            Exit Sub
        End If
        '===================================================================
        Dim rmax As Integer = 20000
        Dim book As Foxtable.XLS.Book
        '打开表格
        book = New Foxtable.XLS.Book(FileName)
        Dim sheetIndex As Integer = 0
        Dim sheet As Foxtable.XLS.Sheet
        '操作第一个Sheet
        sheet = book.Sheets(sheetIndex)
        Dim d As New dictionary(Of Integer, String), stitle As String, lastColIndex As Integer
        ' Sheet row 0 is the header. Columns 0 to 50 are read until the first blank header, and
        ' each header becomes a 100-length string column keyed by its sheet column index.
        For i = 0 To 50
            stitle = sheet(0, i).Text.Trim
            If stitle = "" Then
                lastColIndex = i
                Exit For
            End If
            d.Add(i, stitle)
            t.DataTable.DataCols.Add(stitle, GetType(String), 100)
        Next
        Dim r As Integer
        ' Stops at the first row whose column A is blank. If rows 1 to 3 hold data and row 4 is
        ' blank, r = 4; if none is blank up to rmax, r ends at 20001.
        For r = 1 To rmax
            If sheet(r, 0).Text = "" Then
                Exit For
            End If
        Next
        ' r = 1 means sheet row 1 is already blank, so no data rows are added.
        If r <= 1 Then Exit Sub
        ' Adds r - 1 rows in one call; with r = 4, that is 3 rows.
        t.AddNew(r - 1)
        Dim row As Row
        For rn = 1 To r - 1
            ' Sheet row rn fills table row rn - 1 because the header takes sheet row 0; this
            ' relies on the table having been emptied above.
            row = t.Rows(rn - 1)
            For Each cn As Integer In d.Keys
                row(d(cn)) = sheet(rn, cn).Text
            Next
        Next
    End Sub
    Public Sub AdA7WO4jPlkaqmz5O(ByVal e As Foxtable.ControlEventArgs)
        '================= Code Written By Hand ==================
        If e.Sender.text = "显示所有" Then
            Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "class = 'bug' "
            Tables(e.Form.Name & "_Table2").DataTable.Load()
            e.Sender.text = "显示待处理"
            ' Sorting and row auto-sizing are reapplied after each reload in both branches.
            Tables(e.Form.Name & "_Table2").Sort = "createTime desc"
            Tables(e.Form.Name & "_Table2").AutoSizeRows(2)
        Else
            Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "class = 'bug' and status = '待处理' "
            Tables(e.Form.Name & "_Table2").DataTable.Load()
            e.Sender.text = "显示所有"
            Tables(e.Form.Name & "_Table2").Sort = "createTime desc"
            Tables(e.Form.Name & "_Table2").AutoSizeRows(2)
        End If
    End Sub
End Module
