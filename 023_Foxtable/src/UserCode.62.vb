' Event handlers for several Foxtable forms. Most of them find the table named after the form plus
' "_Table1" and change its load filter, filter or rows. Others put values into the shared Vars
' collection before opening another form, switch controls on or off, or fill a drop-down list.
' Option Compare Text makes the = and <> string tests here ignore case. The work-order pair runs
' in order: the Loaded handler stores the template in the current row's 内容 and starts a 500 ms
' timer, and TimerEvent then moves content between that row, the editor frame and TextBox1.
Option Compare Text
Imports Foxtable
Imports System.IO.File
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Partial Public Module UserCode

    Sub 通用_人员信息_查询(e As ControlEventArgs)
        ' All three Vars entries are set before Open, so they are in place when the query form
        ' starts; each field list holds two names split by |, in matching order.
        Vars("通用模块_传递窗口名称")="部门管理编辑节点"
        Vars("通用模块_传递数据来源字段")="员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段")="部门档案员工号|部门档案员"
        Forms("通用模块_人员信息_查询").Open()
    End Sub

    ''' <summary>
    ''' 显示列名 holds a run of "name|-1|" entries, one for each checked item.
    ''' </summary>
    Sub 显示列表_ItemCheck(e As ItemCheckEventArgs)
        
        Dim oBox As WinForm.CheckedListBox = e.Form.Controls("显示列表")

        ' Checking appends an entry and adds a separating | first if the text doesn't already end
        ' with one: "" becomes "A|-1|", and checking B then gives "A|-1|B|-1|".
        If e.Checked = True Then
            Dim oarray As String = e.Form.Controls("显示列名").text
            If oarray <> "" Then
                If oarray.EndsWith("|") Then
                    e.Form.Controls("显示列名").text = e.Form.Controls("显示列名").text & oBox.Items(e.Index) & "|-1|"
                Else
                    e.Form.Controls("显示列名").text = e.Form.Controls("显示列名").text & "|" & oBox.Items(e.Index) & "|-1|"
                End If
            Else
                e.Form.Controls("显示列名").text = oBox.Items(e.Index) & "|-1|"
            End If

        Else
            ' A leading | is added so the first entry matches the same "|name|" pattern and a name
            ' is never matched inside a longer name; the index found is also where the name starts
            ' in the real text: in "|A|-1|B|-1|", "|B|" is found at 5.
            Dim iResult As Integer = ("|" & e.Form.Controls("显示列名").text).IndexOf("|" & oBox.Items(e.Index) & "|")
            If iResult <> -1 Then
                ' Finds the bar that closes the "-1" field: searching from 5+1+2=8 finds 9, so
                ' Remove(5, 5) deletes "B|-1|" and leaves "A|-1|".
                Dim iResult2 As Integer = e.Form.Controls("显示列名").text.IndexOf("|", iResult + oBox.Items(e.Index).length + 2)
                e.Form.Controls("显示列名").text = e.Form.Controls("显示列名").text.remove(iResult, iResult2 - iResult + 1)
            End If
        End If
    End Sub

    Sub 载入表_Click(e As ControlEventArgs)
        Dim ot = Tables.Item(e.Form.Name & "_Table1")
        ' The condition 1=1 matches every row, so the whole table is loaded.
        ot.DataTable.LoadFilter = "1=1"
        ot.DataTable.Load()
    End Sub

    Sub 导入数据_Click(e As ControlEventArgs)


        Dim oActbl = Tables.Item(e.Form.Name & "_Table1")

        Dim oFileDialog As New OpenFileDialog() '打开文件弹窗
        oFileDialog.Filter = "Excel文件|*.xls;*.xlsx" '过滤器

        Dim oFileName As String '文件名
        '若选中文件后点击【打开】,该文件名赋值给oFileName,反之返回
        If oFileDialog.ShowDialog() = DialogResult.OK Then
            oFileName = oFileDialog.FileName
        Else
            Return
        End If

        '打开xls文件
        Dim oBook As New Foxtable.XLS.Book(oFileName)
        Dim oSheet = oBook.Sheets(0)
        ' Rows already in the table are cleared before the sheet is read, so the table holds only
        ' the imported rows.
        oActbl.DataTable.DataRows.Clear()

        '字典B【Excel标题】
        Dim ExcelProperty As String '标题文本
        '字典C【Excel表投影】
        Dim ExecelIn As New Dictionary(Of Integer, String)
        '逐列比对标题(仅一行)
        For i = 0 To 20
            ' Row 1 of the first sheet is read as the header row, over columns 0 to 20; dictionary
            ' keys are column indexes and values are target column names, and headers that match
            ' nothing are skipped.
            ExcelProperty = oSheet(1, i).Text '第一行,第i列 Text值

            If ExcelProperty = "id" Then
                ExecelIn.Add(i, "id")
            ElseIf ExcelProperty = "月" Then
                ExecelIn.Add(i, "月")
            ElseIf ExcelProperty = "年" Then
                ExecelIn.Add(i, "年")
            ElseIf ExcelProperty.Length = 2 And ExcelProperty.Contains("号") Then
                ExecelIn.Add(i, "畅迪" & ExcelProperty)
            End If
        Next

        '按行赋值
        Dim iRow, iCol As Integer
        Dim oRow As Row
        '字典A【标准表头】
        Dim aStandardProperty() As String = {
            "id",
            "畅迪1号",
            "畅迪2号",
            "畅迪3号",
            "畅迪4号",
            "畅迪5号",
            "年",
            "月"
            }

        ' Data starts at row 2 and stops at the first row whose column 0 is empty, or after row
        ' 1000.
        For iRow = 2 To 1000
            '如果首列标识位为空,则跳出循环
            If oSheet(iRow, 0).Text = "" Then
                Exit For
            End If
            oRow = oActbl.AddNew
            For Each iCol In ExecelIn.Keys
                ' Each cell is written as text into the column that its header mapped to.
                oRow(ExecelIn(iCol)) = oSheet(iRow, iCol).Text
            Next
        Next
    End Sub

    Sub 所属公司_ValueChanged(e As ControlEventArgs)

        Dim otbl As Table = Tables(e.Form.Name & "_Table1")
        ' Single quotes are doubled so a company name containing ' stays inside the filter's
        ' string literal.
        otbl.Filter = "所属公司 ='" & CStr(e.Sender.text).Replace("'", "''") & "'"
    End Sub

    Sub 合同类型_ValueChanged(e As ControlEventArgs)
        ' The two branches are exact opposites: a labor contract enables its own fields and the
        ' expiry fields and disables the probation fields; any other type does the reverse.
        If e.Form.Controls("合同类型").text = "劳动合同" Then
            e.Form.Controls("劳动合同签订类别").Enabled = True
            e.Form.Controls("劳动合同续签次数").Enabled = True
            e.Form.Controls("劳动合同期限类别").Enabled = True
            e.Form.Controls("试用到期日期").Enabled = False
            e.Form.Controls("试用期限").Enabled = False
            e.Form.Controls("合同到期日期").Enabled = True
            e.Form.Controls("合同期限").Enabled = True
        Else
            e.Form.Controls("劳动合同签订类别").Enabled = False
            e.Form.Controls("劳动合同续签次数").Enabled = False
            e.Form.Controls("劳动合同期限类别").Enabled = False
            e.Form.Controls("试用到期日期").Enabled = True
            e.Form.Controls("试用期限").Enabled = True
            e.Form.Controls("合同到期日期").Enabled = False
            e.Form.Controls("合同期限").Enabled = False
        End If
    End Sub

    Sub 人员分组设置_Click(e As ControlEventArgs)
        ' The window opens only when ZMQX returns true for this key.
        If Functions.Execute("ZMQX", "销售协调_市场_销量数据管理_打开") Then
            Functions.Execute("打开窗口通用方法", "销售模块_授权卡管理", 1)
        Else
            Return
        End If

    End Sub

    Sub 资料树_入口类别_投影_AfterEndEdit(e As TreeViewEventArgs)

        Dim mtable = Tables(e.Form.name & "_Table1")
        ' The 物料 node loads all rows not closed; any other node also filters gid by the node row's
        ' tid.
        If e.Node.Name = "物料" Then
            mtable.DataTable.LoadFilter = "beClosed= 0"
        Else

            Dim gid As Integer = e.node.DataRow("tid")
            mtable.DataTable.LoadFilter = "beClosed = 0 and gid = " & gid
        End If

        mtable.DataTable.Load()
        ' Sorting is set after Load so it applies to the freshly loaded rows.
        mtable.Sort = "cInvName"


    End Sub

    Sub 维护费取消_Click(e As ControlEventArgs)
        Dim otbl = Tables("内勤模块_费用计算_维护费管理_Table1")

        ' Reject drops the current row's edits that are not yet saved before the form closes.
        otbl.Current.Reject()
        e.Form.Close()
    End Sub

    Sub 工作单新增_Loaded(e As FormEventArgs)

        Dim browser As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        '加载本地很卡,换个方式,放到网站上加载
        browser.Address = "http://www.company-site.example/WEB2015/sysfile/editor/examples/default.html"

        e.Form.Controls("TextBox1").text = e.Form.Controls("工作单模版").text
        Tables("基础档案_工作单").Current("内容") = e.Form.Controls("工作单模版").text
        ' The timer starts the polling done in TimerEvent.
        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 500
    End Sub

    Sub TimerEvent(e As FormEventArgs)
        If e.Form.ExistControl("WebBrowser1") Then
            ' The editor is used only once its page has at least one frame.
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
                ' The stored content is written into the frame only while the flag is 0, then the
                ' flag is set to 1, so later ticks don't overwrite what the user typed.
                If Vars("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = Tables("基础档案_工作单").Current("内容")

                    Vars("编辑器校验") = 1
                End If

                ' On every tick the frame's HTML is copied back into TextBox1.
                e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If

        End If
    End Sub

    Sub 取消_Click_1(e As ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub 培训年度_ValueChanged(e As ControlEventArgs) '利用年度过滤出分析数据
        Dim otb = Tables(e.Form.Name & "_Table1")
        ' The year value is used without quotes, as a numeric comparison.
        otb.Filter = "培训年度 =" & e.Sender.value
    End Sub

    Sub 下月工作单自动生成_Click(e As ControlEventArgs)
        '将本周编号传递至目标窗口
        Vars("窗口传递参数文本") = e.Form.Controls("id").text
        Forms("工作汇报详情_周汇报_经理").Show
    End Sub

    Sub 出库_Click(e As ControlEventArgs)
        '首先判断输入数量是否大于零
        If e.Form.Controls("数量").value <= 0 Then
            MsgBox("请填写要出库的数量")
            Return
        End If
        '判断输入数量是否大于库存数量
        If e.Form.Controls("选择第二单位").checked = True Then '如果选中第二单位
            If e.Form.Controls("数量").value > e.Form.Controls("第二单位最大值").value Then
                MsgBox("出库数量超过库存数量,无法出库")
                Return
            End If

        Else
            If e.Form.Controls("数量").value > e.Form.Controls("主单位最大值").value Then
                MsgBox("出库数量超过库存数量,无法出库")
                Return
            End If
        End If


        Dim orow As DataRow
        Dim otbl As DataTable = DataTables("物料管理子表")
        Dim aList() As String = {
            "物料编号", "名称", "规格型号", "CAS", "批号", "是否批次相关", "单位类别", "单位", "数量", "生产厂家", "存放位置", "质检状态"
        }  '设定一个数组,包括物料管理主表的所有字段名称

        orow = otbl.AddNew(1)  '子表新增行(+1)(新增行不捕获行号等事件)	
        Dim sCol As String
        For Each sCol In aList '遍历数组 
            ' Each name in aList is both a control name on the form and a column name in 物料管理子表.
            orow(sCol) = e.Form.Controls(sCol).value  '数组值数组的列名通过子窗体抓取融入子表orow数组中,每循环一次加一列数据
        Next

        Dim otable As Table = Tables(e.Form.Name & "_Table1")
        ' Marks the current main row as used once its child row has been added.
        otable.Current.Item("是否已调用") = "是"

        Dim otabControl as Foxtable.WinForm.tabcontrol = e.Form.Controls("tabControl1")
        ' Returns the form to the first tab.
        otabControl.SelectedIndex = 0
      
    End Sub

    Sub 下拉选择时间_Loaded(e As ControlEventArgs)
        '函数 【下拉选择时间】
        'Now() 函数返回当前的日期和时间。
        'Year() 函数返回时期年份，用法：Year(date)，date：必需。规定一个日期/时间

        Dim iNowtime As Date = Now()
        ' The list runs from the current year Y up to Y+4, then from Y-1 down to 2000; if Y-1 is
        ' below 2000, the loop adds nothing.
        Dim iNowYear As Integer = iNowtime.Year '获取当前年份
        '使用变量yearList存储生成的年份下拉列表
        Dim yearList As String = iNowYear.ToString() & "|" & (iNowYear + 1).ToString() & "|" & (iNowYear + 2).ToString() & "|" & (iNowYear + 3).ToString() & "|" & (iNowYear + 4).ToString()

        '生成从iNowYear年之前到2000年的下拉列表
        '年份变量
        Dim iLastNumbYear As Integer

        For iLastNumbYear = iNowYear - 1 To 2000 Step -1
            yearList = yearList & "|" & iLastNumbYear.ToString()
        Next iLastNumbYear

        '变量赋到组件的“ComboList”属性中
        e.Sender.ComboList = yearList
    End Sub

    ''' <summary>
    ''' The temporary table's name is placed in Vars before the import form is opened.
    ''' </summary>
    Sub 从Excel导入数据_Click(e As ControlEventArgs)
      ' 启动窗体调用导入数据函数 
        '临时表名称
       Vars("通用模块_数据导入_表名") = "商务模块_公司发货数据_临时表"

        ' 打开窗体
        Forms("通用模块_数据导入").Open()


        ' The image is swapped on the clicked button, found by its own name.
        e.Form.Controls(e.Sender.name).image = GetImage("select.png")   '更换按钮图片
    End Sub

End Module
