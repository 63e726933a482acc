' Event handlers for Foxtable forms and controls. Each Sub runs on a form or control event and
' then does one of three things: it works on tables named from the form (the form name plus
' "_Table1" or "_Table2"), it sets shared Vars, or it opens another form. The filter handlers
' build filter text from user input and double each single quote before putting it inside a
' literal. The mail-template editor uses three handlers that share Vars("编辑器校验"): the load handler
' fills the text box and starts a one-second timer, the tick handler copies that text into the
' browser editor once and then copies the editor's HTML back on every tick, and a third handler
' sets the flag back to 0. Option Compare Text makes this module's string = and <> comparisons
' ignore case.
Option Compare Text
Imports Foxtable
Imports System.Windows.Forms
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Web
Imports Newtonsoft.Json
Imports System.Linq
Imports System.Data.SqlClient

Partial Public Module UserCode


    Public Sub AZ2ICCBV4fRGofGJG(ByVal e As Foxtable.ControlEventArgs)
        '主表模糊筛选
        Dim value As String = e.Sender.text
        ' The filter starts as Nothing, and &= treats that as an empty string, so the first pass
        ' through the loop adds a leading " or ".
        Dim filter As String
        For Each col As String In New String() {"批号"}
            filter &= " or " & col & " like '%" & Replace(value, "'", "''") & "%'"
        Next
        ' Strips the leading " or ". Typing A'B gives " or 批号 like '%A''B%'". Trim removes the
        ' space, Trim("o"c) removes the "o", and Trim("r"c) removes the "r", which leaves " 批号
        ' like '%A''B%'". The trailing quote stops any trailing characters from being trimmed.
        filter = filter.Trim.Trim("o"c).Trim("r"c)
        Tables.Item(e.Form.Name & "_Table2").Filter = filter
    End Sub

    Public Sub AtouEkowYdm1y60vM(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Foxtable.Table
        '设置表格加载过滤
        dt = Tables.Item(e.Form.Name & "_Table1")
        ' The sender text is expected to look like "name|id", and a bare "|" means nothing is
        ' chosen. In that case the second branch loads only rows whose keeper is blank or null.
        If e.Sender.text <> "|" Then
            ' Takes the part after the bar, so "张三|S001" becomes "S001".
            Dim str As String = e.Sender.text.split("|")(1)
            dt.DataTable.LoadFilter = "sKeeperStaffId ='" & str.Replace("'", "''") & "' and sState = '正常' and beDel = 0 "
            ' Load(True) reloads the table from its source using the new LoadFilter, so only
            ' normal, undeleted rows for that keeper are shown.
            dt.DataTable.Load(True)
        Else
            dt.DataTable.LoadFilter = "(sKeeperStaffId = '' or sKeeperStaffId is null ) and sState = '正常' and beDel = 0 "
            dt.DataTable.Load(True)
        End If
    End Sub

    Public Sub An1eUWyVWpH2cmCUh(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AOGZOMLrcnMLY4iI3(ByVal e As Foxtable.ControlEventArgs)
        Forms.Item("商务模块_畅迪价格_新增价格").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub


    Public Sub AWry1lTvgLJHwZD84(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls.Item("工资部门").text = ""
        e.Form.Controls.Item("工资分组").text = ""
    End Sub

    Public Sub A1zqmVAVqPSQW5ta1(ByVal e As Foxtable.ControlEventArgs)
        ' The permission check runs first. Only if it passes does the handler switch the data
        ' source and close both form tables before the form is shown.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
            '连接精武门服务器
            Functions.Execute("连接精武门最高数据源")
            Functions.Execute("进入前关闭表格", "薪资模块_社保公积金类型维护_Table1")
            Functions.Execute("进入前关闭表格", "薪资模块_社保公积金类型维护_Table2")
            Forms.Item("薪资模块_社保公积金类型维护").Show(Integer.MaxValue, Integer.MaxValue)
        Else
            MsgBox("你没有权限")
        End If

    End Sub

    Public Sub AIp74kazXYiLH0tJm(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms.Item("市场管理_数据清洗").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub A3IwQRKb0v8zjgLgV(ByVal e As Foxtable.FormEventArgs)

        Dim treeview As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim dt As Foxtable.DataTable = Foxtable.OO_00oOO.DataTables("内部表_行政区域")

        '关闭树的重绘
        treeview.StopRedraw()
        treeview.Nodes.Clear()

        Dim TN As Foxtable.WinForm.TreeNode
        ' Rows are sorted by 地区编码. Only two-character codes become top-level nodes, and each one
        ' is handed to the 行政区域目录树 function along with the table to add its children.
        For Each Dr As Foxtable.DataRow In dt.Select("", "地区编码")
            '添加第一级节点
            If Not Dr.IsNull("地区编码") AndAlso Dr("地区编码").Length = 2 Then
                ' For a two-character code the substring is the whole code, so code "32" gets the
                ' label "32 " followed by the 地区名称.
                TN = treeview.Nodes.Add(Dr("地区编码"), Dr("地区编码").Substring(Dr("地区编码").length - 2, 2) & " " & Dr("地区名称"))
                Functions.Execute("行政区域目录树", TN, dt)
            End If
        Next
        '重新绘制树
        treeview.ResumeRedraw()
        ' Expands the first top-level node after the tree is rebuilt.
        treeview.Nodes(0).Expand()

    End Sub

    Public Sub A9zk3ig0X2H1C1pN2(ByVal e As Foxtable.FormEventArgs)
        e.Form.DropDownBox.Select()
    End Sub

    Public Sub ASWiOqmcU9P6RCBRd(ByVal e As Foxtable.ControlEventArgs)
        '关闭窗口
        e.Form.Close()
    End Sub

    Public Sub AZQP49KJCCfDlkcJb(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls.Item("workTypeDet").text = ""
    End Sub


    Public Sub ALkECnXrfaNPfCDKs(ByVal e As Foxtable.ControlEventArgs)
        '设置表格过滤为为空
        Dim Table As Foxtable.Table = Tables.Item(e.Form.Name & "_Table1")
        Table.Filter = ""
    End Sub

    Public Sub AAQVBblPbRvMQ3Pwd(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Foxtable.DataTable = Foxtable.OO_00oOO.Functions.Execute("SQLExecuteReader", New Object() {"select distinct billType from lyg_finance_bill"})
        ' Puts "全部" ahead of every distinct billType read from lyg_finance_bill, so it is always
        ' the first choice in the combo list.
        e.Sender.ComboList = "全部|" & dt.GetComboListString("billType")
    End Sub

    Public Sub AzGa0uoW6U67aAPzd(ByVal e As Foxtable.ControlEventArgs)
        '邮件模板编辑
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_非销入职通知模板编辑") Then

        Else
            MessageBox.Show("你没有权限")
            Return
        End If
        ' The template name travels to the next form through a shared Var, which is set before the
        ' form opens.
        Foxtable.OO_00oOO.Vars("窗口传递参数文本") = "非销入职邮件模板"
        Forms.Item("通用邮件模板新").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub


    Public Sub ARGuThlyyqDyE9M4X(ByVal e As Foxtable.ControlEventArgs)
        Tables.Item(e.Form.Name & "_Table1").Filter = "type=1"
        Tables.Item(e.Form.Name & "_Table1").Sort = "创建日期 desc"
    End Sub

    Public Sub AZZWHIaJitEcyaVPi(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Tables.Item("商务模块_品名矫正").AddNew()
        OO_00oOO.Forms.Item("商务模块_品名矫正_编辑").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub Ae4kK42Cl6jJsdRMb(ByVal e As Foxtable.ControlEventArgs)
        '删除按钮
        If Tables.Item(e.Form.Name & "_Table1").Current Is Nothing Then
            Return
        End If
        '如果单据状态不是已归档
        If Tables.Item(e.Form.Name & "_Table1").Current.Item("状态") <> "已归档" Then
            '删除、保存
            Tables.Item(e.Form.Name & "_Table1").Current.Delete()
            Tables.Item(e.Form.Name & "_Table1").Save()
        Else
            MessageBox.Show("已归档数据无法删除,如需删除请先撤销归档")
        End If
    End Sub

    Public Sub AFg36J3EINq0u1MGv(ByVal e As Foxtable.ControlEventArgs)
        Forms.Item("销售模块_库存管理_初始化审核列表").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub


    Public Sub ApcpmioFPkRaCb2Ua(ByVal e As Foxtable.ControlEventArgs)
        With Tables.Item(e.Form.Name & "_Table1")
            .Filter = "beFinished = '已完成'"
        End With
    End Sub

    Public Sub AVB8ZBIMk5Zz8mxZC(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub A1Sl2RBtJWyQe76SX(ByVal e As Foxtable.ControlEventArgs)
        With Tables.Item(e.Form.Name & "_Table1")
            .Filter = "storageRowType in ('月底值','当月数据不变')"
        End With
    End Sub

    Public Sub ASeJxNkHTshSKiCv5(ByVal e As Foxtable.ControlEventArgs)
        ' The three Vars are '|'-separated and set before Open so that the shared lookup form can
        ' read them. The source-field list and the receiving-field list have the same number of
        ' entries.
        OO_00oOO.Vars("通用模块_传递窗口名称") = "劳资模块_人员档案_编辑员工"   '传递控件所在窗体
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "上级编号|上级姓名"
        OO_00oOO.Forms.Item("通用模块_人员信息_查询").Open(Integer.MaxValue, Integer.MaxValue)
        '打开窗体
    End Sub

    Public Sub AB6hWxOLOO9qxy3Mt(ByVal e As Foxtable.FormEventArgs)

        ' Vars("r") must hold a row index into ZM_基础档案_邮件模版. Without it the handler stops before
        ' touching any controls.
        If OO_00oOO.Vars("r") Is Nothing Then
            MessageBox.Show("错误的参数传递!")
            Exit Sub
        End If

        ' Resetting the flag to 0 makes the next timer tick push textbox1 into the editor frame
        ' before it starts reading the frame back.
        OO_00oOO.Vars("编辑器校验") = 0
        Dim WebBrowser As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")

        WebBrowser.Address = OO_00oOO.ProjectPath & "Attachments\editor\examples\Simple.html"

        Dim dr As Foxtable.DataRow
        Dim r As Integer = OO_00oOO.Vars("r")
        dr = OO_00oOO.datatables.item("ZM_基础档案_邮件模版").datarows(r)
        e.Form.Controls("邮件标题").text = dr.item("标题")
        ' The *员工姓名* placeholder in the title is filled from the current row of 协作系统开通_Table2. The
        ' body then gets the employee number and the password decrypted with DecryptText.
        e.Form.Controls("邮件标题").text = e.Form.Controls("邮件标题").text.replace("*员工姓名*", OO_00oOO.tables.item("协作系统开通_Table2").current("员工姓名"))
        e.Form.Controls("textbox1").text = dr.item("内容")
        e.Form.Controls("textbox1").text = e.Form.Controls("textbox1").text.replace("*员工工号*", OO_00oOO.tables.item("协作系统开通_Table2").current("员工编号"))
        e.Form.Controls("textbox1").text = e.Form.Controls("textbox1").text.replace("*员工密码*", DecryptText(OO_00oOO.tables.item("协作系统开通_Table2").current("员工密码"), staffPasswordKey1, staffPasswordKey2))
        ' Starting the one-second timer drives the tick handler that keeps textbox1 and the
        ' browser editor in step.
        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 1000

    End Sub

    Public Sub AwNSzk77RJdbd8HI2(ByVal e As Foxtable.FormEventArgs)
        OO_00oOO.Vars("编辑器校验") = 0
    End Sub

    Public Sub A1pUg3jW9dL95OYfb(ByVal e As Foxtable.FormEventArgs)

        If e.Form.ExistControl("WebBrowser1") = False Then
            Exit Sub
        End If

        ' Nothing is synced until the loaded page has at least one frame, which holds the editor
        ' body.
        If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
            ' Runs once per load: the text box content is written into the editor, and then the
            ' flag is set to 1.
            If OO_00oOO.Vars("编辑器校验") = 0 Then
                e.Form.Controls("WebBrowser1").basecontrol.Document.Window.frames(0).document.body.innerhtml = e.Form.Controls("textbox1").text
                OO_00oOO.Vars("编辑器校验") = 1
            End If
            ' On every tick the text box takes the editor's current HTML, so edits made in the
            ' browser end up in TextBox1.
            e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
        End If

    End Sub

    Public Sub AS1NboOVWtpuA7cHW(ByVal e As Foxtable.ControlEventArgs)
        Dim ctl As Foxtable.WinForm.Control

        ctl = e.Sender
        If TypeOf ctl Is WinForm.Button Then
            ' Static keeps the last click time between calls. On the first call it is still the
            ' default Date, so the interval is very large.
            Static dtOld As Date
            Dim vTime As TimeSpan
            vTime = Now - dtOld
            dtOld = Now
            If vTime.TotalMilliseconds < 1000 Then
            End If
        End If

    End Sub

    Public Sub AB775UnNauuGhw1vY(ByVal e As Foxtable.ControlEventArgs)
        With Tables.Item(e.Form.Name & "_Table1")
            ' The filter refers to the alias b, so it only works with a load query that defines
            ' that alias. Load(True) reloads before the sort is applied.
            .DataTable.LoadFilter = " b.雇佣状态 = '在职'"
            .DataTable.Load(True)
            .Sort = "createTime desc"
        End With
    End Sub

    Public Sub As3VwTHcaSE52SOV2(ByVal e As Foxtable.ControlEventArgs)
        Dim value As String = e.Sender.text
        Dim filter As String
        For Each col As String In New String() {"storageName"}
            ' Same quote doubling and " or " trimming as the 批号 filter, applied here to
            ' storageName on Table1.
            filter &= " or " & col & " like '%" & Replace(value, "'", "''") & "%'"
        Next
        filter = filter.Trim.Trim("o"c).Trim("r"c)
        Tables.Item(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub AAnwKSALg4Aoy0Nxl(ByVal e As Foxtable.ControlEventArgs)
        Forms.Item("代表管理_考勤签到管理_导出复杂报表").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AgZznSsIqDnWdtt5b(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Vars("通用模块_传递窗口名称") = "内勤模块_手机及卡号管理_编辑手机"   '传递控件所在窗体
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名|部门分组"
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "工号|使用者|省份"
        OO_00oOO.Forms.Item("通用模块_人员信息_查询").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AT4sNdCzy49o3upNo(ByVal e As Foxtable.FormEventArgs)
        ' The 销量中间表 table is loaded only if it is missing, so the Clear call that follows always
        ' has a table to work on.
        If (Not OO_00oOO.DataTables.Contains("销量中间表")) Then
            OO_00oOO.DataTables.Load("销量中间表")
        End If
        OO_00oOO.DataTables("销量中间表").DataRows.Clear(True)
    End Sub

    Public Sub ANiVxWGi6DU6T5NHd(ByVal e As Foxtable.ControlEventArgs)
        Dim openfile As New OpenFileDialog
        openfile.Filter = "pdf文件|*.pdf|图形文件|*.bmp;*.jpg;*.gif|word文件|*.doc;*.docx|ppt文件|*.ppt;*.pptx|excel文件|*.xls;*.xlsx"
        If openfile.ShowDialog() = DialogResult.OK Then
            e.Form.Controls("fileLocation").text = openfile.FileName
        End If


    End Sub

    Public Sub Az0HTJZVjFdodl9JH(ByVal e As Foxtable.FormEventArgs)
        Dim btn As Foxtable.WinForm.Button
        btn = e.Form.Controls("button5")
        ' Clicking button5 runs that button's click handler before the headers are translated and
        ' the two user styles are registered on Table1.
        btn.PerformClick()

        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        Dim Table As Foxtable.Table = Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1")
        Table.DataTable.AddUserStyle("红底白字", Color.Red, Color.White)
        Table.DataTable.AddUserStyle("灰底", Color.PapayaWhip, Color.Black)
    End Sub

    Public Sub AuJWxVbdsPcbF8hnI(ByVal e As Foxtable.ControlEventArgs)
        Forms("学校档案_联系备忘录管理").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
End Module
