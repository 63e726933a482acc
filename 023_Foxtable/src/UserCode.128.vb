Option Compare Text

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Web
Imports System.Math
Imports System.Drawing
Imports System.Net.Mail
Imports Foxtable
Imports Foxtable.Entity
Imports Foxtable.Web.Portal
Imports Foxtable.Web
Imports Foxtable.Database
Imports Foxtable.Extensions
Imports Framework.Data
Imports Newtonsoft.Json
Imports Newtonsoft.Json.JsonConvert
Imports Foxtable.WebServices
Imports AesForJwm
Imports C1.C1Excel

Partial Public Module UserCode


#Region "权限管理分配权限"
    ''' <summary>
    ''' Event handlers for Foxtable windows: loading and filtering tables, opening other windows,
    ''' printing, reports, file copy and upload, and a permission tree. Most handlers find their
    ''' grid by the form name plus "_Table1" or a similar suffix, so renaming a window breaks that
    ''' lookup. Values going to another window are put in the shared Vars collection before that
    ''' window is shown. Permission checks, confirmations and payroll work are passed to
    ''' Functions.Execute by function name. Reloads set DataTable.LoadFilter first and then call
    ''' Load, so the filter decides which rows come back.
    ''' </summary>
    Public Sub ASd1C0CLPAhI4xer6(ByVal e As Foxtable.FormEventArgs)
        ' The three text boxes are filled from the current row first, because the check-marking
        ' loop below reads the 权限 box and needs it already set.
        Forms("基础档案_权限管理_分配权限").Controls("权限").text = Tables("基础档案_权限管理_table1").Current.Item("权限")
        Forms("基础档案_权限管理_分配权限").Controls("员工编号").text = Tables("基础档案_权限管理_table1").Current.Item("员工编号")
        Forms("基础档案_权限管理_分配权限").Controls("员工姓名").text = Tables("基础档案_权限管理_table1").Current.Item("员工姓名")

        '将模块、权限加入树节点
        Dim tv As WinForm.TreeView = e.Form.Controls("TreeView1")
        ' BuildTree nests the catalogue rows as 分组, then 模块, then 权限, so node levels 0, 1 and 2
        ' match those columns.
        tv.BuildTree("基础档案_权限目录", "分组|模块|权限", "", "")
        tv.ExpandAll()
        For Each node As WinForm.TreeNode In tv.AllNodes
            If node.Level = 0 Then
                ' Each name is the node's path wrapped in 【】, the same form as the entries in the
                ' permission text.
                node.Name = "【" & node.DataRow("分组") & "】"
                node.Text = node.DataRow("分组")
            End If
            If node.Level = 1 Then
                ' The closing bracket keeps prefixes from matching: 【A_B】 is not a substring of
                ' 【A_B_C】, so a granted permission under a module does not also tick the module.
                node.Name = "【" & node.DataRow("分组") & "_" & node.DataRow("模块") & "】"
                node.Text = node.DataRow("模块")
            End If

            If node.Level = 2 Then
                node.Name = "【" & node.DataRow("分组") & "_" & node.DataRow("模块") & "_" & node.DataRow("权限") & "】"
                node.Text = node.DataRow("权限")
            End If
            '如果权限描述中有相应地模块和权限，则将节点对应地check选中
            If e.Form.Controls("权限").text.contains(node.Name) Then
                node.Checked = True
            End If

        Next
    End Sub
#End Region

#Region "离职查询"
    Public Sub ArE40scocxtArekoS(ByVal e As Foxtable.FormEventArgs)
        ' Only rows with moneyBeClear = 0 are fetched from the database, not just hidden in the
        ' grid.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "moneyBeClear = 0"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub
#End Region

#Region "内勤模块_中专费"
    Public Sub AIxP0k0XNIYFSSluS(ByVal e As Foxtable.ControlEventArgs)
        ' An empty LoadFilter loads every row of the table.
        Tables("内勤模块_办事处管理_Table1").DataTable.LoadFilter = ""
        Tables("内勤模块_办事处管理_Table1").DataTable.Load()
    End Sub
#End Region

#Region "高级筛选"
    Public Sub AhhInrqBlw0pYtnIY(ByVal e As Foxtable.ControlEventArgs)
        '设置变量
        '要传递的变量值
        Vars("窗口传递参数文本") = e.Form.Name & "_Table1"
        ' The target table name goes into Vars before Show, so it is already there when the filter
        ' window opens.
        Forms("高级筛选_不加载筛选").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region

#Region "导入非销售人员绩效考核工资_Button2_Click"
    Public Sub ARUZXADuZbPAJt3XG(ByVal e As Foxtable.ControlEventArgs)
        Forms("薪资模块_导入非销考核工资").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region

#Region "表单_离职社保和公积金减员_Button1"
    Public Sub AuBNncPPmdC2CZ0V0(ByVal e As Foxtable.ControlEventArgs)
        Dim staffRow As Row

        ' The empty Then branch lets the work go on only when ZMQX returns True for this
        ' permission key.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        ' The current row supplies the staffId and staffName used below; Nothing means no row is
        ' selected.
        staffRow = Tables(e.Form.Name & "_Table1").Current

        If staffRow Is Nothing Then
            MsgBox("请选择数据")
            Exit Sub
        End If

        ' The 按钮确定 function asks the user to confirm, with the staff name in the question; a False
        ' answer stops here.
        If Functions.Execute("按钮确定", "是否确认对" & staffRow.Item("staffName") & "操作离职社保和公积金减员") Then
        Else
            Exit Sub
        End If

        ' The year and month of the current payroll period are taken from the returned date and
        ' passed on.
        Dim currentDate As Date = Functions.Execute("返回当前薪资年月")

        Functions.Execute("离职社保公积金减员", staffRow.Item("staffId"), currentDate.Year, currentDate.Month)

        MsgBox("操作成功")
    End Sub
#End Region

#Region "发货统计汇总"
    Public Sub Aou3zHrDDmrVZZ3Lx(ByVal e As Foxtable.ControlEventArgs)
        '当前表格
        Dim t As Table = Tables("用友发货订单_汇总_Table1")

        '删除所有分组
        t.SubtotalGroups.Clear()

        ' 添加新的分组
        t.GroupAboveData = True
        t.TreeVisible = True
        t.SpillNode = True

        ' 设置总计
        Dim sg As New SubtotalGroup
        ' Groups are added from outer to inner: a grand total over all rows ("*"), then per
        ' cDepName, then per cSTName inside each department.
        sg.Aggregate = AggregateEnum.Sum
        sg.GroupOn = "*"
        sg.TotalOn = "moneySum,changdi1,changdi2,changdi3,changdi4,changdi5,dianci,bloodPrick,discountSum"
        sg.Caption = "总计"
        t.SubtotalGroups.Add(sg)

        ' 创建两个按列分组的柱状分组
        sg = New SubtotalGroup
        sg.Aggregate = AggregateEnum.Sum
        sg.GroupOn = "cDepName"
        sg.TotalOn = "moneySum,changdi1,changdi2,changdi3,changdi4,changdi5,dianci,bloodPrick,discountSum"
        ' {0} is replaced by the group value, so a department named Sales shows as "Sales 小计".
        sg.Caption = "{0} 小计"
        t.SubtotalGroups.Add(sg)

        sg = New SubtotalGroup
        sg.Aggregate = AggregateEnum.Sum
        sg.GroupOn = "cSTName"
        sg.TotalOn = "moneySum,changdi1,changdi2,changdi3,changdi4,changdi5,dianci,bloodPrick,discountSum"
        sg.Caption = "{0} 小计"
        t.SubtotalGroups.Add(sg)

        '调用Subtotal方法执行汇总
        t.Subtotal(False)
    End Sub
#End Region

#Region "转出人员可改密码"
    Public Sub AWuffWV8fjIBGdJm6(ByVal e As Foxtable.ControlEventArgs)
        ' Loads only sales staff who are employed and have no role set.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "职员身份='销售' and 雇佣状态 ='在职' and 角色 is null"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub
#End Region

#Region "员工开通登录帐号_Table1_FilterChanging"
    Public Sub AVlxrpOuaxramULwr(ByVal e As Foxtable.ControlEventArgs)
        ' Single quotes are doubled so the keyword cannot end the filter literal: O'Neil becomes
        ' O''Neil.
        Dim keyword As String = Replace(CStr(e.Form.Controls("查询").text), "'", "''")
        ' The same keyword is matched anywhere in name, number or email; an empty box gives '%%'
        ' and shows all rows.
        Tables(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & keyword & "%'  or  员工编号  Like '%" & keyword & "%' or 公司邮箱  Like '%" & keyword & "%'   "
    End Sub
#End Region

#Region "员工开通密码_Table1_Loaded"
    Public Sub AqsbxaL2hONwtJLp0(ByVal e As Foxtable.ControlEventArgs)

    End Sub
#End Region

#Region "员工开通登录帐号_Label1_MouseEnter"
    Public Sub AaPZrT6zULhfPJd1u(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ShowToolTip("此处协调填写", 1500)
    End Sub
#End Region

#Region "V招聘模块_网站简历"
    Public Sub AhBpn8tnAZrI5a4JG(ByVal e As Foxtable.FormEventArgs)
        ' Clicking 刷新 loads the data before the header captions and row styles are applied.
        e.Form.Controls("刷新").PerformClick()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已上架", Color.Lime, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("未关联物料", Color.Red, Color.Black)
    End Sub
#End Region

#Region "V招聘模块_网站简历_按钮1_点击"
    Public Sub AyW97OpaOgImymw7P(ByVal e As Foxtable.ControlEventArgs)
        Dim tS As String = ProjectPath & "Attachments\网站简历模板.doc"
        Dim reportPath As String = ProjectPath & "Reports\简历缓存.doc"
        ' 创建报表
        Dim r As New Foxtable.WordReport(Tables("V招聘模块_网站简历_Table1"), tS, reportPath)

        ' Only the current row goes into the document.
        r.BuildOne(Tables("V招聘模块_网站简历_Table1").Current)
        r.Show()
    End Sub
#End Region

#Region "导入员工随机数"
    Public Sub AtprHr2PZCN3pce9O(ByVal e As Foxtable.ControlEventArgs)
        For Each r As Row In Tables(e.Form.Name & "_Table1").Rows
            ' Rand.Next(100) gives each row a number from 0 to 99; rows may share a value.
            r.Item("随机种子") = Rand.Next(100)
        Next
    End Sub
#End Region

#Region "办事处财产一览_查询_Button1_Click1"
    Public Sub AIMgrkUgyzmKtCXbj(ByVal e As Foxtable.ControlEventArgs)
        Forms("办事处_办事处财产一览").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region

#Region "物料材料子表格删除行按钮"
    Public Sub Ak525LNCVXulwjVJG(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables("物料管理子表")
        If t.Current Is Nothing Then
            MsgBox("请先选择要删除的数据")
            Exit Sub
        End If
        ' The underlying DataRow is deleted; the check above stops a call on a missing selection.
        t.Current.DataRow.Delete()
    End Sub
#End Region

#Region "进销存进出存查询_下载模板_Button4_Click"
    Public Sub ALzVMUC3tY8czL069(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "Excel文件|*.xls"
        sfd.FileName = "进出存上传模板"
        If sfd.ShowDialog() = DialogResult.OK Then
            '复制模板文件
            FileSys.CopyFile(ProjectPath & "Attachments\进出存上传模板.xls", sfd.FileName, True)
            Dim p As New Foxtable.Process
            p.File = sfd.FileName
            p.Start()
        End If
    End Sub
#End Region

#Region "编辑器行校验前按钮_Click"
    Public Sub AJxYgVjVNxFwHP423(ByVal e As Foxtable.ControlEventArgs)
        ' Sets the shared 编辑器校验 flag to 1.
        Vars("编辑器校验") = 1
    End Sub
#End Region

#Region "仓库管理_库存盘点_按钮1_Click"
    Public Sub AiDVAkIwA0bg7YbJv(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_table1")
        If t.Current Is Nothing Then
            MsgBox("请先选择要开始盘点的仓库")
            Exit Sub
        End If
        ' The selected warehouse id goes through Vars to the 盘点记录 window.
        Dim wId As Integer = t.Current.Item("wId")

        '要传递的变量值
        Vars("窗口传递参数数字") = wId

        Forms("仓库管理_盘点记录").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region

#Region "获取用友数据表头中文化"
    Public Sub AhpQPQvg8zdxEH34k(ByVal e As Foxtable.FormEventArgs)
        Dim colName As String() = {"cInvName", "cInvStd", "cInvUnit", "cInvId", "alias"}
        Dim colCaption As String() = {"名称", "规格型号", "主单位", "编号", "别名"}
        Dim i As Integer
        ' The two arrays are paired by index, so colName(i) gets colCaption(i); they must stay the
        ' same length.
        For i = 0 To colName.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(colName(i)).Caption = colCaption(i)
        Next
        '显示
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
    End Sub
#End Region

#Region "部门结构中的TreeView1_AfterSelect"
    Public Sub AT4yt278XHEefBRhK(ByVal e As Foxtable.TreeViewEventArgs)

        Dim tree As WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim sfc As String = ""
        ' A prefix match: a node named 01 selects department codes 01, 0101, 0102 and so on.
        sfc = "部门代码 like '" & e.Node.Name & "%'"

        Tables(e.Form.Name & "_Table1").Filter = sfc
    End Sub
#End Region

#Region "部门结构添加子节点"
    Public Sub A2w79nRB7wCaMMPMz(ByVal e As Foxtable.ControlEventArgs)
        Vars("通用模块_传递窗口名称") = "部门管理添加子节点"
        ' Source fields and target controls are pipe lists paired by position: 员工编号 to 负责人工号, 员工姓名
        ' to 部门负责人.
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "负责人工号|部门负责人"

        Forms("通用模块_人员信息_查询").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region

#Region "管理奖负责人新增_Table1_FilterChanging"
    Public Sub ANVvTu5kDPmiu6RBx(ByVal e As Foxtable.ControlEventArgs)

        Dim filter As String = e.Form.Controls("filter").text
        With Tables(e.Form.Name & "_Table1").DataTable
            ' The filter control's text is used as the database load condition exactly as typed.
            .LoadFilter = filter
            .LoadPage = 0
            ' Loads at most 1000 rows ordered over id, reversed so the rows with the highest ids
            ' come first.
            .LoadTop = 1000
            .LoadOver = "id"
            .LoadReverse = True
            .Load(False)
        End With

        ' 自动调整行高
        Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
    End Sub
#End Region

#Region "画像筛选窗口_Button1_Click"
    Public Sub A1IzTm5khVC9lLpzu(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " _Identify is not null "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub
#End Region

#Region "离职申请清空直属上级_Button1_Click"
    Public Sub ASBTStpejgCMNzF32(ByVal e As Foxtable.ControlEventArgs)
        ' Name and staff id are cleared together so neither is left without the other.
        e.Form.Controls("directChiefName").value = ""
        e.Form.Controls("directChiefStaffId").value = ""
    End Sub
#End Region

#Region "离职申请清空区域经理_Button1_Click"
    Public Sub A0Zegpg4rKlhcHJ5Y(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("qyjl").Value = " "
        e.Form.Controls("qyjlStaffId").Value = " "
    End Sub
#End Region

#Region "new管理奖列表_Button1_Click"
    Public Sub ARqHziC2Cx3M1Nl5Y(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_管理奖列表").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region

#Region "无需安排总览设置颜色_Click"
    Public Sub AfCGIECowwtXz5beK(ByVal e As Foxtable.ControlEventArgs)

        ' Editing needs the 行编辑 permission; without it only a message is shown.
        If Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") Then
            If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
                System.Windows.Forms.MessageBox.Show("必须选中一条记录!")
                Exit Sub
            End If
            ' Only the current row is marked grey, and it is saved right away.
            Tables(e.Form.Name & "_Table1").Current.Item("人员类别") = "灰色"
            Tables(e.Form.Name & "_Table1").Current.Save()
        Else
            System.Windows.Forms.MessageBox.Show("您好,您没有权限")
        End If

    End Sub
#End Region

#Region "销售计划变更_Button15_Click"
    Public Sub AodjKR9gjYwDJQpxG(ByVal e As Foxtable.ControlEventArgs)
        If Tables(e.Form.Name & "_table3").Current Is Nothing Then
            System.Windows.Forms.MessageBox.Show("必须选中一条记录!")
        Else
            Dim r As DialogResult = System.Windows.Forms.MessageBox.Show("确认删除吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If r = DialogResult.Yes Then
                ' The row is kept and marked 已删除, then the table is saved and reloaded from the
                ' database.
                Tables(e.Form.Name & "_table3").Current.Item("状态") = "已删除"
                Tables(e.Form.Name & "_table3").Save()
                Tables(e.Form.Name & "_table3").DataTable.Load()
            End If
        End If
    End Sub
#End Region

#Region "查看证照_ftp上传文件_Button1_Click"
    Public Sub AEt4uOyqnPQDJhsmK(ByVal e As Foxtable.ControlEventArgs)
        Dim ftp As New FTPClient
        ' ftp服务地址
        ftp.Host = "203.0.113.10"
        ' ftp登录账户
        ftp.Account = "ftpuser"
        ftp.Password = "<FTP_PASSWORD>"
        ftp.Port = 22

        ftp.RootDir = "/files.example/web2015/sysfile/客户档案/"

        Dim ofd As New OpenFileDialog()
        ofd.Filter = "*|*.*"
        Dim fn As String

        If ofd.ShowDialog() = DialogResult.OK Then
            fn = ofd.FileName

            ' 附件 holds file names joined by "|": the first upload stores "a.pdf" and the next
            ' makes "a.pdf|b.jpg".
            If ftp.Upload(fn) Then
                If Tables("商务模块_客户档案").Current.Item("附件") = "" Then
                    Tables("商务模块_客户档案").Current.Item("附件") = FileSys.GetName(fn)
                Else
                    Tables("商务模块_客户档案").Current.Item("附件") = Tables("商务模块_客户档案").Current.Item("附件") & "|" & FileSys.GetName(fn)
                End If
            Else
                MessageBox.Show("上传证照文件失败!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Raising CurrentChanged on the customer grid makes its handlers run again after 附件
            ' changes.
            Tables("商务模块_客户管理_Table1").RaiseCurrentChanged()
            ' The list box gets the same pipe-separated text, one entry per uploaded file.
            e.Form.Controls("ListBox1").ComboList = Tables("商务模块_客户档案").Current.Item("附件")
        End If
    End Sub
#End Region

#Region "员工Table1打印考勤登记表"
    Public Sub AojvGVKTWBIol140f(ByVal e As Foxtable.ControlEventArgs)
        Dim yStr As String = e.Form.Controls("y").text
        Dim mStr As String = e.Form.Controls("m").text
        With Tables(e.Form.Name & "_Table2").PrintInfo
            ' The title joins the texts of the y and m boxes around 年 and 月 as typed, with no
            ' check on them.
            .Title = yStr & "年" & mStr & "月考勤表"
            ' The subtitle reads the current row of Table1, so a row must be selected there.
            .SubTitle = "考勤主管:" & Tables(e.Form.Name & "_Table1").Current.Item("员工姓名")
            .LandScape = True
            .PaperKind = 9
            .FitIntoPage = True
        End With
        Tables(e.Form.Name & "_Table2").Print(True, True)
    End Sub
#End Region

#Region "提取社保数据"
    Public Sub ATd0slxJCVAvgXJwv(ByVal e As Foxtable.ControlEventArgs)
        ' Passes a fixed year and month instead of the current payroll period used elsewhere.
        Functions.Execute("生成社保数据", 2021, 4)
    End Sub
#End Region

#Region "筛选无银行卡号_Button29_Click"
    Public Sub AN3e4TqwwmNUeUtq4(ByVal e As Foxtable.ControlEventArgs)
        ' Shows rows that have a company but no bank card number.
        Tables(e.Form.Name & "_Table1").Filter = "belongedCompany is not null and bankCardNum is null"
    End Sub
#End Region

#Region "行政区域_一级下拉查看_Button213_Click"
    Public Sub APrTrwqayqkWrL8zA(ByVal e As Foxtable.ControlEventArgs)
        Forms("V招聘模块_行政区域").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region

#Region "关闭窗体_Button1_Click"
    Public Sub ArhIlPm3SITiNEKfb(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub
#End Region

End Module
