' Holds control-event handlers for Foxtable forms. Each takes the ControlEventArgs of the clicked
' or opened control and works on fixed tables or on tables named after the form. Several handlers
' pass values to another form by writing a Vars entry, often pipe-joined text, before calling Show
' or Open, so that entry is already set when the form appears. Others do the following: load a
' table through a quote-escaped LoadFilter and build a Word report; build a row filter from six
' search boxes; export a grid to Excel and open the file; or add, delete, reject and save rows.
' Option Compare Text makes the string comparisons below, such as the empty-text checks, ignore
' case.
Option Compare Text
Imports System.IO
Imports System.Reflection
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.Mail
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Data.SqlClient
Imports Foxtable
Imports Foxtable.Util
Imports C1.C1Excel
Imports C1.C1Excel.Style
Imports Foxtable.Freeware
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Security.Cryptography

Partial Public Module UserCode

    Public Sub AHPdK4P7ymJJqERGF(e As Foxtable.ControlEventArgs)

        ' The table is loaded only when it is not yet in DataTables, so a repeated click does not
        ' load it a second time before the filter is set.
        If DataTables.Contains("内勤模块_新员工评估表") Then
        Else
            DataTables.Load("内勤模块_新员工评估表")
        End If

        ' Appending "" turns a missing Vars value into text, and doubling single quotes keeps a
        ' value like O'Neil inside the literal as 'O''Neil'.
        DataTables("内勤模块_新员工评估表").LoadFilter = "  员工编号 = '" & Replace(Vars("通用模块_传递员工编号") & "", "'", "''") & "' and  日期 = '" & Replace(Vars("通用模块_传递日期") & "", "'", "''") & "'  "
        DataTables("内勤模块_新员工评估表").Load(True)

        Dim tpath As String
        Dim path As String
        Dim t1 As String
        ' The employee number of the current row after the filtered load names the output file, so
        ' each employee gets a separate report file.
        t1 = Tables("内勤模块_新员工评估表").Current("员工编号")
        tpath = ProjectPath & "Attachments\模版_新员工胜任度评估表.docx"
        path = ProjectPath & "Reports\那啥生成的文件_" & t1 & ".doc"
        ' The report is built from the template into path, then shown, so Build must come before
        ' Show.
        Dim report As New WordReport(Tables("内勤模块_新员工评估表"), tpath, path)
        report.Build()
        report.Show()

    End Sub

    Public Sub ADFNxf4VNh37H6Z9I(e As Foxtable.ControlEventArgs)
        '个人模块_年终总结表填报_登记取消按钮
        Tables("个人模块_年终总结表填报_table1").Current.Reject()
        ' Reject discards the current row's unsaved edits before the form closes.
        e.Form.Close()
    End Sub

    Public Sub A1HuJgUsTISEgXr3Y(e As Foxtable.ControlEventArgs)
        '个人模块_年终总结表填报_登记删除
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
        Tables(e.Form.Name & "_Table1").Current.Delete()
    End Sub

    ''' <summary>
    ''' Fills the sender's drop-down with the current and previous year, pipe separated, so a
    ''' current year Y gives the list "Y|Y-1".
    ''' </summary>
    Public Sub AuysxWXA5XRsSPcDF(e As Foxtable.ControlEventArgs)
        '销售模块_提成到账单_打开时
        e.Sender.ComboList = Now().Year & "|" & (Now().Year - 1)

    End Sub

    ''' <summary>
    ''' The calling form's name and a field token are joined with a pipe and written before Show.
    ''' </summary>
    Public Sub AL0NWolKyj8bwo3az(e As Foxtable.ControlEventArgs)
        '固定资产管理_信息管理_打开时
        Vars("窗口传递参数文本") = e.Form.Name & "|sSiteId"
        Forms("固定资产管理_选择存放位置").Show()
    End Sub

    Public Sub ArJOLzWOhzRV1wTio(e As Foxtable.ControlEventArgs)
        '人事模块_员工业务卡_登记_取消按钮
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' The number is written before the selection form is shown, so it is set when that form opens.
    ''' </summary>
    Public Sub AMT7xzLinq7sEvxWD(e As Foxtable.ControlEventArgs)
        '销售模块_惊喜提成采购_选择市场科室
        Vars("窗口传递参数数字") = 2
        Forms("销售模块_提成特殊计算规则配置_市场科室选择").Show()
    End Sub

    Public Sub A8ZoXIUIDONjtMcK1(e As Foxtable.ControlEventArgs)
        '人力资源模块_通讯录_多个条件单个输入_搜索按钮
        Dim sText1 As String = e.Form.Controls("条件一").text, sText2 As String = e.Form.Controls("条件二").text, sText3 As String = e.Form.Controls("条件三").text, sText4 As String = e.Form.Controls("条件四").text, sText5 As String = e.Form.Controls("条件五").text, sText6 As String = e.Form.Controls("条件六").text
        ' Doubling single quotes keeps each box's text inside the quoted filter literals.
        sText1 = Replace(sText1, "'", "''") : sText2 = Replace(sText2, "'", "''") : sText3 = Replace(sText3, "'", "''") : sText4 = Replace(sText4, "'", "''") : sText5 = Replace(sText5, "'", "''") : sText6 = Replace(sText6, "'", "''")
        ' Every search box is tested against all eight of these columns.
        Dim sField() As String = {"员工编号", "员工姓名", "公司邮箱", "省份", "城市", "劳动合同类型", "人员类别", "职员身份"}
        Dim sFilterOne, sFilterTwo, sFilterThree, sFilterFour, sFilterFive, sFilterSix, sTemp As String

        ' Builds six OR chains, one per box; the empty check skips a leading " or " on the first
        ' column. Boxes one to three match substrings with Like '%text%', and boxes four to six
        ' need an exact match; for example, "Li" in box one gives (员工编号 like '%Li%' or 员工姓名 Like
        ' '%Li%' ...).
        For Each sTemp In sField

            If sFilterOne = "" Then
                sFilterOne = sFilterOne & sTemp & (" like '%" & sText1 & "%' ")
            Else
                sFilterOne = sFilterOne & " or " & sTemp & (" Like '%" & sText1 & "%' ")
            End If
            If sFilterTwo = "" Then
                sFilterTwo = sFilterTwo & sTemp & (" like '%" & sText2 & "%' ")
            Else
                sFilterTwo = sFilterTwo & " or " & sTemp & (" Like '%" & sText2 & "%' ")
            End If
            If sFilterThree = "" Then
                sFilterThree = sFilterThree & sTemp & (" like '%" & sText3 & "%' ")
            Else
                sFilterThree = sFilterThree & " or " & sTemp & (" Like '%" & sText3 & "%' ")
            End If
            If sFilterFour = "" Then
                sFilterFour = sFilterFour & sTemp & (" = '" & sText4 & "' ")
            Else
                sFilterFour = sFilterFour & " or " & sTemp & (" = '" & sText4 & "' ")
            End If
            If sFilterFive = "" Then
                sFilterFive = sFilterFive & sTemp & (" = '" & sText5 & "' ")
            Else
                sFilterFive = sFilterFive & " or " & sTemp & (" = '" & sText5 & "' ")
            End If
            If sFilterSix = "" Then
                sFilterSix = sFilterSix & sTemp & (" = '" & sText6 & "' ")
            Else
                sFilterSix = sFilterSix & " or " & sTemp & (" = '" & sText6 & "' ")
            End If
        Next
        sFilterOne = "(" & sFilterOne & ")"
        sFilterTwo = "(" & sFilterTwo & ")"
        sFilterThree = "(" & sFilterThree & ")"
        sFilterFour = "(" & sFilterFour & ")"
        sFilterFive = "(" & sFilterFive & ")"
        sFilterSix = "(" & sFilterSix & ")"
        ' Rows whose 是否选中 is 1 are always excluded. The three Like groups are always added; an
        ' empty box gives '%%', which matches any non-null value.
        Dim sFilter As String = "(是否选中 is null or 是否选中 <> 1 ) and " & sFilterOne & " and " & sFilterTwo & " and " & sFilterThree

        ' Equality groups are added only when their box has text; an empty box would otherwise
        ' demand a column equal to ''.
        If sText4 <> "" Then
            sFilter = sFilter & " and " & sFilterFour
        End If
        If sText5 <> "" Then
            sFilter = sFilter & " and " & sFilterFive
        End If
        If sText6 <> "" Then
            sFilter = sFilter & " and " & sFilterSix
        End If
        Tables(e.Form.Name & "_Table2").Filter = sFilter
        ' The same filter text is written into 条件汇总 so the applied condition can be seen.
        e.Form.Controls("条件汇总").text = sFilter

    End Sub

    Public Sub Ala39jQsYvY3m5XUu(e As Foxtable.ControlEventArgs)
        '薪资模块_工资部门管理_部门添加按钮
        Forms("薪资模块_工资部门管理_编辑").Show()
    End Sub

    Public Sub AInngGjGAqB0GkHJs(e As Foxtable.ControlEventArgs)
        '销售模块_特殊费用编辑_编辑菜单条_多行编辑
        Dim sColName As String = e.Form.Controls("matchType").text
        ' Without a match type there is nothing to pass to the next form, so the handler stops
        ' here.
        If sColName = "" Then
            MsgBox("先选择匹配类型")
            Exit Sub
        End If

        ' The match type and this form's name are passed pipe-joined.
        Vars("窗口传递参数文本") = sColName & "|" & e.Form.Name

        Forms("销售模块_特殊费用编辑_选择匹配关系").Show()
    End Sub

    Public Sub AgKhko3LzGWeN2drg(e As Foxtable.ControlEventArgs)
        '人事模块_岗位管理_登记删除
        Dim msg As DialogResult = MessageBox.Show("确认删除吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' The row is deleted only on Yes, and Save writes the deletion at once.
        If msg = Windows.Forms.DialogResult.Yes Then
            Tables("V招聘模块_人事管理_岗位管理").Current.Delete()
            Tables("V招聘模块_人事管理_岗位管理").Save()
        End If
    End Sub


    ''' <summary>
    ''' Exports this form's Table1 to an .xls file; the sheet name takes the year and month boxes'
    ''' text.
    ''' </summary>
    Public Sub AW5UG4dPtkv2sOsQP(e As Foxtable.ControlEventArgs)
        Dim sfd As SaveFileDialog = New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sf As New SaveExcelFlags
            ' Flags add row numbers, keep cell styles and export only visible content.
            sf.RowNumber = True
            sf.CellStyle = True
            sf.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "医易网销量" & e.Form.Controls("年").text & "年" & e.Form.Controls("月份").text & "月", sf)
            Dim filedo As Foxtable.Process = New Foxtable.Process
            filedo.File = sfd.FileName
            ' Opens the saved file with the program associated with its type.
            filedo.Start()
        End If
    End Sub

    Public Sub A7PWqK16gYIQzkmnp(e As Foxtable.ControlEventArgs)
        '人事模块_员工业务卡_浏览_统计按钮
        Forms("人事模块_员工业务卡_统计").Show()
    End Sub

    Public Sub AI7up3SGyxmegyXOo(e As Foxtable.ControlEventArgs)
        Dim TreeView As Foxtable.WinForm.TreeView = e.Form.Controls("treeView1")

        ' SelectedNode supplies the node whose icon is changed.
        Dim Current As Foxtable.WinForm.TreeNode = TreeView.SelectedNode
        Current.IconFile = "building.png"
    End Sub

    Public Sub A5EEopdNEqRT3JvyO(e As Foxtable.ControlEventArgs)
        '招聘模块_库存管理_出库登记表2.1_登记的新添加按钮
        Tables(e.Form.Name & "_Table1").AddNew()
        ' Saving straight after AddNew stores the new row at once.
        Tables(e.Form.Name & "_Table1").Current.Save()
    End Sub

    Public Sub AYQtiGdXSyMcD0138(e As Foxtable.ControlEventArgs)
        ' 由于终端医院表内容加载较多，增加市通过下拉选正后，再增加的新表中条件设置为 市 编辑框中数值 结果显示为空
        ' 避免弹出窗体直接查询条件过多，采用弹窗时新增表再添加条件，查询条件设置空值，解决弹出窗体时卡顿现象
        If DataTables.Contains("基础档案_终端医院") Then
            '表已经加载，不再加载
        Else
            ' On first load the LoadFilter is set empty and the table is loaded again, so the
            ' first open reloads with no row condition.
            DataTables.Load("基础档案_终端医院")
            DataTables("基础档案_终端医院").LoadFilter = ""
            DataTables("基础档案_终端医院").Load(True)
        End If

        Forms("AssignMarketing").Open()


    End Sub

    Public Sub ASIAE45IGjDPX7uTM(e As Foxtable.ControlEventArgs)
        '新增销售模块_人员信息标准表单
        Vars("编辑器校验") = 0
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Copies the displayed text into the control's Value, so text typed into the box becomes its
    ''' value.
    ''' </summary>
    Public Sub A4ckUBtwVRx8WGIct(e As Foxtable.ControlEventArgs)
        '评估模块_部门绩效_小计编辑_部门简称
        e.Form.Controls("部门简称").value = e.Form.Controls("部门简称").text
    End Sub

    Public Sub Axca5GPfnsnPEOfjI(e As Foxtable.ControlEventArgs)
        '销售协调_市场_销量计划数_统计新_菜单栏_总览
        If Functions.Execute("ZMQX", "销售协调_市场_销量计划数_总览") Then
            Dim t1 As String = e.Form.Controls("planYear").value
            Dim t2 As String = e.Form.Controls("drugType").text
            ' The plan year and drug type are passed pipe-joined, in that order.
            Vars("窗口传递参数文本") = t1 & "|" & t2
            Forms("销量计划数_统计新").Show()
        Else
            MsgBox("你没有权限")
        End If


    End Sub

End Module
