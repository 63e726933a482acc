Option Compare Text
Option Strict Off
Imports Foxtable
Imports System.Text.RegularExpressions

Partial Public Module UserCode

    Public Sub ATdJw81ItQ21o4JIE(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.CheckBox1.CheckedChanged
        '改表达式只能用在 Form.CheckBox1.CheckedChanged 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        If e.Sender.checked Then
            ' Ticking the box clears the expiry date before disabling the picker, so a hidden
            ' stale date is never kept; unticking only re-enables it, and the field stays empty.
            e.Form.Controls("enabledDate").value = Nothing
            e.Form.Controls("enabledDate").enabled = False
        Else
            e.Form.Controls("enabledDate").enabled = True
        End If
    End Sub
    Public Sub Al1FQuTcjxxswjDwP(ByVal e As Foxtable.FormEventArgs)
        '窗口加载表达式
        '继承自事件：Form.Form.Load
        '改表达式只能用在 Form.Form.Load 事件上
        '默认Me 表达式为事件触发所在的窗体实例 Form
        '事件对象为：FormEventArgs ，如果要获取触发事件的窗体实例 ，可以使用对象的 Form 属性
        Dim str As String
        str = CStr(Vars("窗口传递参数文本"))
        e.Form.Controls("窗口传递参数文本").text = str
        ' Only the part before the first "|" names the data source. "A|B" gives "A", and text
        ' without "|" is used whole.
        e.Form.Controls("数据源").text = str.Split("|"c)(0)
    End Sub
    Public Sub AwZg4zAIZLhu0bqe2(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.btQuery.Click
        '改表达式只能用在 Form.btQuery.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        ' This replaces whatever rows were loaded with only the rows whose status is 进行中.
        tb.DataTable.LoadFilter = "status = '进行中' "
        tb.DataTable.Load()
    End Sub
    Public Sub Ahx77w6Ti2WLYEcxt(ByVal e As Foxtable.FormEventArgs)
        '窗口加载表达式
        '继承自事件：Form.Form.Load
        '改表达式只能用在 Form.Form.Load 事件上
        '默认Me 表达式为事件触发所在的窗体实例 Form
        '事件对象为：FormEventArgs ，如果要获取触发事件的窗体实例 ，可以使用对象的 Form 属性
        Dim 物料编号 As Integer = CInt(Vars("窗口传递参数数字"))
        e.Form.Controls("wId").value = 物料编号

        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        tb.DataTable.LoadFilter = "wId =" & 物料编号
        tb.DataTable.Load()

        '设置列标题
        Dim ColC() As String = {"cInvName", "cInvStd", "cInvUnit", "cInvNum", _
        "beBatch", "factoryName", "batchNum", "enabledDate", "place", "alias"}

        Dim CapC() As String = {"物料名称", "规格", "主单位", "数量", "是否批次相关", _
        "生产厂家", "批号", "有效期", "存放位置", "别名"}

        For I As Integer = 0 To ColC.Length - 1
            tb.Cols(ColC(I)).Caption = CapC(I)
        Next
        ' Called after the captions are assigned so the header is built from them.
        tb.DataTable.BuildHeader()

        ' Six decimals is the same precision as the 0.000001 stock threshold used by the search
        ' filter.
        tb.DataTable.DataCols("cInvNum").SetFormat("0.000000")

        ' This column is added after loading, so it is filled only for rows present at this point.
        ' Rows loaded later stay empty.
        tb.DataTable.DataCols.Add("是否已调用", GetType(String))
        Dim dt As DataTable = DataTables("物料管理子表")
        Dim Rows As RowCollection = tb.Rows
        For Each row As Row In Rows
            Dim wid As Integer = row("cInvId")
            Dim PH As String = row("batchNum")
            ' A row counts as used when the sub table has the same material number and batch
            ' number. Single quotes in the batch are doubled so they stay inside the literal.
            If dt.Find("物料编号=" & wid & " and 批号 ='" & Replace(PH, "'", "''") & "'") IsNot Nothing Then
                row("是否已调用") = "是"
            End If
        Next
        tb.DataTable.AddUserStyle("已调用", Color.Lime, Color.Black)
    End Sub
    Public Sub AMKhPK6AfRlNfNLI6(ByVal e As Foxtable.ControlEventArgs)
        '控件编辑前事件表达式
        '继承自事件：Form.YearMonthCheck.BeforeEdit
        '改表达式只能用在 Form.YearMonthCheck.BeforeEdit 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        If e.Sender.Value Is Nothing Then
            ' Editing is refused while the control has no value.
            e.Cancel = True
        End If
    End Sub
    Public Sub AtdP62UjU8OEPM4Vc(ByVal e As Foxtable.ControlEventArgs)
        '控件编辑后事件表达式
        '继承自事件：Form.YearMonthCheck.AfterEdit
        '改表达式只能用在 Form.YearMonthCheck.AfterEdit 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Vars("编辑器校验") = 1
    End Sub
    Public Sub A3ZWvTwTar7iKaTti(ByVal e As Foxtable.ControlEventArgs)
        '控件编辑后事件表达式
        '继承自事件：Form.textbox1.AfterEdit
        '改表达式只能用在 Form.textbox1.AfterEdit 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Dim ss As String
        Dim str As String = CStr(e.Form.Controls("textbox1").text)
        ' "0" and "" are rejected outright. Text that Val reads as a non-zero number must be at
        ' least 3 characters long, so "12" is rejected and "123" passes. Text that starts with a
        ' non-number passes at any length.
        If str = "0" Or str = "" Then
            MsgBox("搜索不能少于3个字符")
            Exit Sub
        ElseIf Val(str) = 0 Then

        Else
            If str.Length <= 2 Then
                MsgBox("搜索不能少于3个字符")
                Exit Sub
            End If
        End If
        ''编写过滤条件
        Dim ss1() As String = {"staffId", "员工姓名", "cardName"}
        For Each st As String In ss1
            ' Each pass prepends " or ", so the string starts with an extra "or" that the next
            ' line removes.
            ss = ss & " or " & st & " like '%" & Replace(str, "'", "''") & "%'"
        Next
        ' Trimming spaces, then "o", then "r" strips the leading "or". Trimming stops at the
        ' following space, and the string ends in a quote, so the conditions themselves are
        ' untouched.
        ss = ss.Trim.Trim("o"c).Trim("r"c)
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        tb.Filter = ss
    End Sub
    Public Sub A6eJMt2oJ38uDVzHH(ByVal e As Foxtable.ControlEventArgs)
        '控件编辑后事件表达式
        '继承自事件：Form.WTS00账号2.AfterEdit
        '改表达式只能用在 Form.WTS00账号2.AfterEdit 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
    End Sub
    Public Sub AzDv8ilKQdw1tcJCl(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.结束本页.Click
        '改表达式只能用在 Form.结束本页.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        e.Form.Close()
    End Sub
    Public Sub AOPCGL82DC6hsLk3C(ByVal e As Foxtable.FormEventArgs)
        '窗口加载表达式
        '继承自事件：Form.Form.Load
        '改表达式只能用在 Form.Form.Load 事件上
        '默认Me 表达式为事件触发所在的窗体实例 Form
        '事件对象为：FormEventArgs ，如果要获取触发事件的窗体实例 ，可以使用对象的 Form 属性
        e.Form.Controls("id").Value = Vars("窗口传递参数数字")
    End Sub
    Public Sub AIWCRkCrNxxcmq8W0(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.CheckButton.Click
        '改表达式只能用在 Form.CheckButton.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Dim tb As Table = Tables(e.Form.Name & "_Table1")

        '年初、月中
        tb.Filter = "storageRowType in ('月底值','当月数据不变') and (cd1Num < 0 or cd2Num<0 or cd3Num <0 or cd4Num <0 or cd5Num < 0)"
    End Sub
    Public Sub ABPJBW9JQ6cLhf3zn(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.导入.Click
        '改表达式只能用在 Form.导入.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Forms("医易网_导入咨询订单").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Public Sub AHprPIntBFkpTSevj(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.MySearch.Click
        '改表达式只能用在 Form.MySearch.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form

        If e.Form.Controls("TextBox1").text = "" Then
            Dim tb As Table = Tables(e.Form.Name & "_Table1")
            ' A blank search sets a filter with no condition, which shows every loaded row.
            tb.Filter = "  "
        Else
            Dim tb As Table = Tables(e.Form.Name & "_Table1")
            ' The same text is matched against all four level columns, with quotes doubled in each
            ' copy.
            tb.Filter = " 一级  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' or 二级  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' or 三级  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' or 终端  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'    "
        End If
    End Sub
    Public Sub AxBwf6ZD0kQO9lCVS(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.导出Excel.Click
        '改表达式只能用在 Form.导出Excel.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form

        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        ' An empty table stops before the save dialog opens.
        If tb.Rows.Count = 0 Then
            MsgBox("当前无数据")
            Exit Sub
        End If


        Dim dlg As New SaveFileDialog()
        dlg.Filter = "Excel文件|*.xls"
        ' The timestamp runs to the second (14 digits), so repeated exports get different default
        ' names.
        dlg.FileName = "资产清单导出" & Format(Now, "yyyyMMddHHmmss")
        If dlg.ShowDialog = DialogResult.OK Then
            Dim flg As New SaveExcelFlags
            flg.RowNumber = True
            flg.CellStyle = True
            flg.VisibleOnly = True
            Dim sheetTitle As String = "固定资产清单"
            Dim book As New XLS.Book()        '定义Excel文件
            Dim sht As XLS.Sheet = book.Sheets(0)    '定义Excel文件的第一个Sheet
            Dim dt As DataTable = DataTables("lyg_fa_cards_position")

            '先填充表头
            For j As Integer = 0 To tb.Cols.Count - 1
                ' Hidden columns are skipped but keep their index j. The sheet therefore mirrors
                ' table positions and leaves blank columns where hidden ones sit.
                If tb.Cols(j).Visible = True Then
                    ' Sheet row 0 holds the captions, so data row i is written to sheet row i + 1.
                    sht(0, j).Value = tb.Cols(j).Caption
                    sht.Cols(j).Width = tb.Cols(j).Width
                End If
            Next
            '再填充数据
            For i As Integer = 0 To tb.Rows.Count - 1
                For j As Integer = 0 To tb.Cols.Count - 1
                    If tb.Cols(j).Visible = True Then
                        If tb.Cols(j).Name = "sSiteId" Then
                            ' 0 means no site. Other ids are shown as the completeName of the
                            ' matching position row, and the cell stays blank when no row matches.
                            If tb.Rows(i).Item(j) <> 0 Then
                                If dt.Find("id = " & tb.Rows(i).Item(j)) IsNot Nothing Then
                                    sht(i + 1, j).Value = dt.Find("id = " & tb.Rows(i).Item(j), "", 0).item("completeName")
                                End If
                            End If
                        ElseIf tb.Cols(j).IsDate = True Then
                            ' Dates on or before 1990-01-01 are left blank. Later dates are
                            ' written as yyyy-MM-dd text.
                            If tb.Rows(i).Item(j) > New Date(1990, 1, 1) Then
                                sht(i + 1, j).Value = Format(tb.Rows(i).Item(j), "yyyy-MM-dd")
                            End If
                        Else
                            sht(i + 1, j).Value = tb.Rows(i).Item(j)
                        End If
                    End If
                Next
            Next
            book.Save(dlg.FileName)   '调用Save方法保存文件

            ' The saved file is opened with the program Windows associates with .xls.
            Dim p As New Process()  '转换完成后打开生成的Excel文件
            p.File = dlg.FileName
            p.Start()
        End If
    End Sub
    Public Sub ADsZilyaYLInkG7kN(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.Button10.Click
        '改表达式只能用在 Form.Button10.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Forms("V招聘模块_重复简历数据集").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Public Sub A4dpivjBCvnV1waDy(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.打开高级筛选.Click
        '改表达式只能用在 Form.打开高级筛选.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Vars("窗口传递参数文本") = e.Form.Name & "_Table1"
        Forms("高级筛选").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub
    Public Sub ApFw4BlbOuC8W0n2G(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.搜索按钮.Click
        '改表达式只能用在 Form.搜索按钮.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Dim y As Integer = CInt(e.Form.Controls("年").value)
        Dim m As Integer = CInt(e.Form.Controls("月").value)

        Dim dt As DataTable = Tables(e.Form.Name & "_table1").DataTable
        dt.LoadFilter = " year(劳务实习协议到期日期)  = " & y & " and  month(劳务实习协议到期日期)  = " & m & "  "
        ' The sort order is set before Load so it applies to this load.
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub
    Public Sub A5bUkMhQ2QOG6qOW6(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：ToolBar.新增.Click
        '改表达式只能用在 ToolBar.新增.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        If Functions.Execute("ZMQX", "证券_官网维护_投资者关系_发布公告") Then
            Forms("投资者关系发布公告").Open(Integer.MaxValue, Integer.MaxValue)
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub
    Public Sub AhCrQsYoSTrgd2RYI(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.删除单据.Click
        '改表达式只能用在 Form.删除单据.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        If tb.Current Is Nothing Then
            MsgBox("请先选中行")
            Exit Sub
        End If

        Dim r As Row = tb.Current
        Dim billnum As String = r("billNum")
        Dim createtime As Date = r("createTime")

        ' The cut-off is midnight three days before today. If today is day 10, bills created
        ' before day 7 at 00:00 are refused.
        If createtime < Now.Date.AddDays(-3) Then
            MsgBox("只能删除创建日期3天内的单据")
            Exit Sub
        End If


        If Functions.Execute("按钮确定", "确认删除单据【" & billnum & "】?") Then
        Else
            Exit Sub
        End If

        ' The flag is saved first. Remove then takes the row out of the loaded table, so the
        ' record stays in the source with beDel = 1.
        r("beDel") = 1
        r.Save()
        r.Remove()
    End Sub
    Public Sub AMrnLH96I7awC7m8B(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.工号不匹配数据.Click
        '改表达式只能用在 Form.工号不匹配数据.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        ' This shows rows whose two staff id columns disagree.
        tb.Filter = "staff_id <> staffId"
    End Sub
    Public Sub ASkEbnJIJYRwQZZUt(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.删除.Click
        '改表达式只能用在 Form.删除.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Dim result As DialogResult = MessageBox.Show("确认删除吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            ' This works on one fixed table, not on the table named after the current form.
            If Tables("G销售协调_W费用管理_模板管理_Table1").Current IsNot Nothing Then
                Tables("G销售协调_W费用管理_模板管理_Table1").Current.Delete()
                ' Save commits the delete; without it the row would only be marked deleted in
                ' memory.
                Tables("G销售协调_W费用管理_模板管理_Table1").Save()
                MessageBox.Show("成功删除")
            Else
                MessageBox.Show("当前未选择行")
            End If
        End If
    End Sub
    Public Sub AeHCTnSSfVT0srBhG(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.Button2.Click
        '改表达式只能用在 Form.Button2.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        Dim tableName As String = e.Form.Controls("table_name").text
        ' The name is concatenated into SQL, so only word characters, dots and square brackets are
        ' accepted.
        If tableName Is Nothing OrElse Not Regex.IsMatch(tableName, "^[\w.\[\]]+$") Then
            MsgBox("表名无效")
            Exit Sub
        End If
        ' Only rows whose id is null are returned.
        Dim sql As String = "select * from " & tableName & " where id Is null"
        tb.Fill(sql, "黑匣子数据源")
        Functions.Execute("黑匣子表头中文化函数", tb.Name, tableName)

        ' The column is added only when Fill has not already produced it, since adding it twice
        ' would fail.
        If Not tb.Cols.Contains("导入结果") Then
            tb.DataTable.DataCols.Add("导入结果", GetType(String), 100)
        End If
    End Sub
    Public Sub ATtaCI52Ty3DLOUwK(ByVal e As Foxtable.FormEventArgs)
        '窗口加载表达式
        '继承自事件：Form.Form.Load
        '改表达式只能用在 Form.Form.Load 事件上
        '默认Me 表达式为事件触发所在的窗体实例 Form
        '事件对象为：FormEventArgs ，如果要获取触发事件的窗体实例 ，可以使用对象的 Form 属性
        e.Form.Controls("companyName").text = "样本企业集团"
    End Sub
    Public Sub ADh9xor6OP4NNjxHX(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.新增.Click
        '改表达式只能用在 Form.新增.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Forms("固定资产管理_固定资产卡片_存放位置").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Public Sub AJrbbqiBMCcBqrRac(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.新增.Click
        '改表达式只能用在 Form.新增.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Tables(e.Form.Name & "_table1").AddNew()
    End Sub
    Public Sub AGgp8z0tWTTnPCpmb(ByVal e As Foxtable.ControlEventArgs)
        '控件编辑后事件表达式
        '继承自事件：Form.TextBox1.AfterEdit
        '改表达式只能用在 Form.TextBox1.AfterEdit 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Dim str As String = e.Sender.text
        Dim ss As String

        ''编写过滤条件
        Dim ss1() As String = {"cInvName", "cInvStd", "alias", "CAS"}
        For Each st As String In ss1
            ss = ss & " or " & st & " like '%" & EscapeLikeFilterText(str) & "%'"
        Next
        ss = ss.Trim.Trim("o"c).Trim("r"c)
        If e.Form.Controls("不含0库存数据").checked Then
            ' The OR chain is wrapped in parentheses so the stock condition applies to every term,
            ' not just the last. Values at or below 0.000001 count as no stock.
            ss = "(" & ss & ")" & " and cInvNum > 0.000001"
        End If

        Dim tb As Table = Tables(e.Form.Name & "_Table2")
        tb.Filter = ss

    End Sub
    Public Sub AOYP1ksSGjt5TvVOr(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.ComboList.Click
        '改表达式只能用在 Form.ComboList.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        If DataTables.Contains("基础档案_行政区域") = False Then DataTables.Load("基础档案_行政区域")
        Dim province, city As String
        province = e.Form.Controls("Province").Value
        city = e.Form.Controls("City").Value
        ' The county list is limited to the chosen province and city, with quotes doubled in both
        ' values.
        e.Sender.ComboList = DataTables("基础档案_行政区域").GetComboListString("县", "省 = '" & Replace(province, "'", "''") & "' and 市 = '" & Replace(city, "'", "''") & "'", "")
    End Sub
    Public Sub AS8A6EKrUOMQbwUjC(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.选择第二单位.Click
        '改表达式只能用在 Form.选择第二单位.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        If e.Form.Controls("选择第二单位").checked = True Then
            ' The quantity resets to the maximum for whichever unit is now selected.
            e.Form.Controls("数量").value = e.Form.Controls("第二单位最大值").value
        Else
            e.Form.Controls("数量").value = e.Form.Controls("主单位最大值").value
        End If
    End Sub
    Public Sub APMF9ffKAPnoeROPB(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.白名单按钮.Click
        '改表达式只能用在 Form.白名单按钮.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Forms("销售模块_df计算白名单").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Public Sub AZFk5aUBqDGZwZMCz(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.所在学校按钮.Click
        '改表达式只能用在 Form.所在学校按钮.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Forms("学校档案_新增学校").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Public Sub AWuqj4Ry4J04YHmSE(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.Button3.Click
        '改表达式只能用在 Form.Button3.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form

        If e.Form.BaseForm.Width * 0.9 < 500 Then
            e.Form.BaseForm.Width = 500
            MessageBox.Show("已缩放至最小！")
        Else
            e.Form.BaseForm.Width = e.Form.BaseForm.Width * 0.9
        End If


        If e.Form.BaseForm.Height * 0.9 < 500 Then
            e.Form.BaseForm.Height = 500
        Else
            e.Form.BaseForm.Height = e.Form.BaseForm.Height * 0.9
        End If
    End Sub
    Public Sub AeEv9JSX51FsWd8hQ(ByVal e As Foxtable.ControlEventArgs)
        '控件点击事件表达式
        '继承自事件：Form.组织架构按钮.Click
        '改表达式只能用在 Form.组织架构按钮.Click 事件上
        '默认Me 表达式为 事件触发当前控件。
        '事件对象为：ControlEventArgs ，如果要获取触发事件的控件 ，可以使用对象的 Sender 属性
        '事件对象为：ControlEventArgs ，如果要获取事件触发所属的窗体 ，可以使用 Form 关键字，例如 Form
        Forms("组织架构管理新").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
End Module
