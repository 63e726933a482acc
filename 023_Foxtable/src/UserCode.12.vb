' Event handlers for several forms that filter, load, reorder, export and message the rows of each
' form's own grid, which they find by appending "_Table1", "_Table2" or "_Table3" to the form
' name. Forms pass parameters through shared Vars entries, which must be set before the receiving
' form opens or loads. Filter strings are built by concatenation, with single quotes doubled so
' typed text cannot end the quoted literal early. The editor handlers work in order: a load
' handler fills TextBox1 from a template and starts a timer. A second handler pushes TextBox1 into
' the browser frame once, then keeps copying the frame's HTML back into TextBox1.
Option Compare Text
Imports Foxtable
Imports Foxtable.Events
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.IO
Imports System.Windows.Forms

Partial Public Module UserCode


#Region "劳资人事"

#Region " 查询已选择人员的"


#End Region


#Region "人员信息_查询"



    Public Sub APPMx9L5UUZwS76pf(ByVal e As Foxtable.ControlEventArgs)
        Dim belongedYear, belongedMonth As Integer
        belongedYear = e.Form.Controls("belongedYear").value
        belongedMonth = e.Form.Controls("belongedMonth").value

        Dim nameList As List(Of String)
        Dim tb As Table
        tb = Tables(e.Form.Name & "_Table1")
        nameList = tb.DataTable.GetValues("staffId")
        ' Sends the same fixed message once for each staffId value that GetValues returns, passing
        ' the staffId as the first argument to the named function.
        For Each n As String In nameList
            Functions.Execute("企业微信琅琊阁推送消息", {n, "科室医易网数据可以通过琅琊阁-》医易网销量自助查询"})
        Next
    End Sub

    Public Sub ASYfhabsvasKnQApy(ByVal e As Foxtable.ControlEventArgs)
        ' Quotes are doubled, so a company name like O'Neil becomes 'O''Neil' inside the filter.
        Tables(e.Form.Name & "_Table1").Filter = "所属公司 ='" & Replace(e.Sender.text, "'", "''") & "'"
    End Sub

    Public Sub AzNtxlcFzlP3oz5Vt(ByVal e As Foxtable.ControlEventArgs)

        ' Moves the current row to one position after where it is now, then saves it so the new
        ' position persists.
        Tables(e.Form.Name & "_Table1").Current.Move(Tables(e.Form.Name & "_Table1").Position + 1)
        Tables(e.Form.Name & "_Table1").Current.save
    End Sub

    Public Sub AVQvlzULpRFwh5Yug(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table
        tb = Tables(e.Form.Name & "_Table1")
        For Each row As Row In tb.Rows
            row.Checked = False

        Next


    End Sub

    Public Sub AQYhO3eQuh9R12gKV(ByVal e As Foxtable.ControlEventArgs)
        Dim txt As String = Replace(e.Sender.text, "'", "''")
        Dim firfilter As String


        Dim List() As String = New String() {"sAssetName", "sFirstDutyName", "sAssetNum", "sDeviceNum"}

        Dim field As String

        For Each field In List
            ' Each pass prepends " or ", so for text ab the string is " or sAssetName like '%ab%'
            ' or sFirstDutyName like '%ab%' ..." with a dangling leading "or".
            firfilter = firfilter & " or " & field & " like '%" & txt & "%'"
        Next
        ' Trim drops the outer spaces, Trim("o") then strips the leading o and Trim("r") the
        ' following r, leaving " sAssetName like '%ab%' or ..."; the trailing quote stops anything
        ' being cut at the end.
        firfilter = firfilter.Trim.Trim("o").Trim("r")

        Tables(e.Form.Name & "_Table1").Filter = firfilter
    End Sub


    Public Sub ADfRh1QQQPvEXPUA5(ByVal e As Foxtable.ControlEventArgs)

        Vars("通用模块_传递窗口名称") = "销售协调销售架构管理编辑节点"

        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"

        Vars("通用模块_传递控件接收字段") = "负责人工号|部门负责人"
        ' The three Vars are read by the lookup form, so they are set before Open.
        Forms("通用模块_人员信息_查询").Open()
    End Sub

    Public Sub AqGPrOQsLbjsI3fEI(ByVal e As Foxtable.ControlEventArgs)
        Forms("劳资人事_工资说明").Open()
    End Sub

    Public Sub AJ8WYQTFUf7DCmKn8(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

#End Region

#End Region


#Region "通用模块"


    Public Sub Al0ljxyog6yuZs6H7(ByVal e As Foxtable.FormEventArgs)
        Dim treeChart As WinForm.TreeView
        treeChart = e.Form.Controls("TreeView1")
        Dim dt As Foxtable.DataTable
        dt = DataTables("基础档案_组织架构")
        treeChart.StopRedraw()              '将Redraw设置为False，防止出现闪烁
        '将树的节点全部清空
        treeChart.Nodes.Clear()
        Dim nodekey As WinForm.TreeNode
        ' Rows are read sorted by 部门代码 so top-level nodes are added in code order.
        For Each dr As Foxtable.DataRow In dt.Select("", "部门代码")

            ' Only two-character codes start a top-level node; the named function receives that
            ' node and the whole table.
            If Not dr.IsNull("部门代码") AndAlso dr.Item("部门代码").Length = 2 Then


                ' For a two-character code the Substring takes the whole code, so code 01 with
                ' name X gives key 01 and text "01 X".
                nodekey = treeChart.Nodes.Add(dr.Item("部门代码"), dr.Item("部门代码").Substring(dr.Item("部门代码").length - 2, 2) & " " & dr.Item("部门名称"))
                Functions.Execute("组织架构目录树", nodekey, dt)

            End If
        Next
        treeChart.ResumeRedraw()            '将Redraw恢复为True，开始显示

        treeChart.Nodes(0).Expand()
        treeChart.ExpandAll()

    End Sub

    Public Sub AEaicJVtxyWth2x93(ByVal e As Foxtable.FormEventArgs)
        ' Loading the form runs the same logic as a manual click on 刷新数据.
        e.Form.Controls("刷新数据").performClick()
    End Sub


#End Region

#Region " 保存数据 "


    Public Sub AdXHI1SV0CeU9aHQX(ByVal e As Foxtable.ControlEventArgs)

        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        tb.Filter = "年假天数 = -1"

    End Sub



    Public Sub ABAICdJzdm4MmotHr(ByVal e As Foxtable.ControlEventArgs)

        Dim sfd As New SaveFileDialog

        sfd.Filter = "Excel文件|*.xls"

        If sfd.ShowDialog = DialogResult.OK Then

            Dim flags As New SaveExcelFlags

            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            ' VisibleOnly exports only what the grid currently shows, with row numbers and cell
            ' styles, into a sheet named 销售考勤通报记录.
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "销售考勤通报记录", flags)

            Dim p As New Foxtable.Process
            ' Starting a process on the saved file opens it with whatever program the system
            ' associates with .xls.
            p.File = sfd.FileName
            p.Start()
        End If
    End Sub


    Public Sub AKmos2HQ4qU4BNwVk(ByVal e As Foxtable.ControlEventArgs)
        Dim node As WinForm.TreeNode
        Dim treechart As WinForm.TreeView
        treechart = e.Form.Controls("TreeView1")
        node = treechart.SelectedNode
        '判断是否选中根节点，并且使用Level属性或者Parent属性判断，Parent为null，Level等于0都表示根节点
        If node IsNot Nothing AndAlso node.Level = 0 Then
            MsgBox("根节点不支持上下移动")
        Else
            If node IsNot Nothing Then
                node.MoveUp()

            End If
            ' Focus returns to the tree, and the save click runs even when no node was selected.
            treechart.Select()
            '进行爹级虚拟字段的保存
            e.Form.Controls("保存").performClick()
        End If
    End Sub


    Public Sub AMxRdLhxIIjwPp2Nr(ByVal e As Foxtable.ControlEventArgs)
        Forms("协作系统开通").Show()
    End Sub

    Public Sub Au50rr24PAZyHP8HS(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table
        tb = Tables(e.Form.Name & "_Table2")
        ' An always-true expression removes any earlier filter.
        tb.Filter = "1=1"
    End Sub


    Public Sub ARxc3Xa7WkA4gnmor(ByVal e As Foxtable.ControlEventArgs)
        Dim ts, te As Date
        ts = e.Form.Controls("ts").Value
        te = e.Form.Controls("te").Value
        Dim filter As String = "b.companyId='" & CStr(e.Form.Controls("id").Value).Replace("'", "''") & "' "

        ' An unset date equals Nothing for a Date, so that bound is left out of the filter.
        If ts <> Nothing Then
            filter = filter & " and transTime>='" & ts & "' "
        End If
        If te <> Nothing Then
            ' Adding one day and using < keeps every time on the chosen end day, up to midnight.
            filter = filter & " and transTime<'" & te.AddDays(1) & "' "
        End If
        Tables(e.Form.Name & "_Table3").DataTable.LoadFilter = filter
        Tables(e.Form.Name & "_Table3").DataTable.Load()
        ' Sorting happens after Load so the newly loaded rows are ordered.
        Tables(e.Form.Name & "_Table3").Sort = "createTime desc"
    End Sub

    Public Sub ArB59BVks8YCalTLs(ByVal e As Foxtable.ControlEventArgs)
        ' The next step needs a selected hospital row in the other form's table; without one
        ' nothing is enabled.
        If Tables("内勤模块_进出存管理_Table1").Current IsNot Nothing Then
            MessageBox.Show("您已选择医院:" & Tables("内勤模块_进出存管理_Table1").Current.Item("终端医院名称") & ".该医院未按科室拆分计算提成,未按渠道拆分计算库存!点击确定直接进行下一步合并运算.")
            ' The selection buttons are locked and 计算提成 is unlocked, so the steps run in this
            ' order.
            e.Form.Controls("选择医院").Enabled = False
            e.Form.Controls("选择科室").Enabled = False
            e.Form.Controls("计算提成").Enabled = True
        Else
            MessageBox.Show("您当前没有选择任何一家医院!无法进行下一步操作")
        End If

    End Sub

    Public Sub ASXEq6KY96aFtyHyH(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        If Vars("窗口传递参数文本") <> "" Then
            ' The parameter is "id|name"; for "12|abc" the filter becomes name = 'abc' and
            ' recordId=12.
            Dim UserTableId As Integer = Vars("窗口传递参数文本").split("|")(0)
            Dim RealTableName As String = Vars("窗口传递参数文本").split("|")(1)
            e.Form.Controls("label1").Text = RealTableName
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "name = '" & RealTableName.Replace("'", "''") & "' and recordId=" & UserTableId
            Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = "theDate desc"
            Tables(e.Form.Name & "_Table1").DataTable.Load()

        End If
    End Sub

    Public Sub AHOqjrN8tKf9rh9Qq(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").GroupSubtotal(True)
    End Sub

    Public Sub AtJ8SxLPhuo9jZ7Xq(ByVal e As Foxtable.FormEventArgs)
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        If Vars("窗口传递参数文本") <> "" Then
            Dim list() As String = CType(Vars("窗口传递参数文本"), String).split("|")
            ' The parameter must hold exactly two numeric parts; otherwise the handler returns
            ' before loading and before the header function runs.
            If list.Length <> 2 Then Return
            Dim hospitalId, officeId As Long
            If Not Long.TryParse(list(0), hospitalId) OrElse Not Long.TryParse(list(1), officeId) Then Return
            tb.DataTable.LoadFilter = "beDel=0 and beHistory=1 and hospitalId=" & hospitalId & " and officeId=" & officeId
            tb.DataTable.Load()
        End If
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

    End Sub

    Public Sub A7AWqFaa4EA5kGLTW(ByVal e As Foxtable.ControlEventArgs)
        ' Empty text shows all rows again.
        If e.Sender.Text = "" Then
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        Else
            ' The same escaped text is matched as a substring of staffId, staffName or province.
            Tables(e.Form.Name & "_Table1").Filter = "staffId like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' or staffName like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' or province like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' "

        End If
    End Sub

#Region "公告编辑器"

    Public Sub ARl35DCAyd6imUWNd(ByVal e As Foxtable.FormEventArgs)
        Dim wb As WinForm.WebBrowser = e.Form.Controls("WebBrowser1")

        wb.Address = "http://portal.example/WEB2015/sysfile/editor/examples/default.html"

        ' Both the title and the template use the current row of 协作系统开通, which must be selected
        ' before this form opens.
        e.Form.Controls("邮件标题").text = "【系统开通】" & Tables("行政模块_协作系统开通_Table1").Current.Item("员工姓名") & ",您好!您的协作系统已开通,请及时下载登录!"

        e.Form.Controls("入职邮件模版").text = e.Form.Controls("入职邮件模版").text.replace("[员工编号]", Tables("行政模块_协作系统开通_Table1").Current.Item("员工编号"))
        ' The stored password goes through DecryptText before it replaces the [员工密码] placeholder.
        e.Form.Controls("入职邮件模版").text = e.Form.Controls("入职邮件模版").text.replace("[员工密码]", DecryptText(Tables("行政模块_协作系统开通_Table1").Current.Item("员工密码")))
        e.Form.Controls("TextBox1").text = e.Form.Controls("入职邮件模版").text
        ' A 500 ms timer lets the page load before the sync handler copies content into it.
        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 500

    End Sub


    Public Sub A3UMZyrRxNw84ABCx(ByVal e As Foxtable.FormEventArgs)

        If e.Form.ExistControl("WebBrowser1") Then

            ' The frame count stays zero until the editor page has built its inner frame, so
            ' nothing is copied before that.
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then

                If Vars("编辑器校验") = 0 Then '表示只加载静态内容一次，因为会重复加载内容下去？
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = e.Form.Controls("TextBox1").text
                    ' The flag stops TextBox1 from being written into the editor again on later
                    ' calls.
                    Vars("编辑器校验") = 1

                End If

                ' On every call the editor's HTML is copied back, so TextBox1 always holds the
                ' user's latest edits.
                e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If

        End If

    End Sub

    Public Sub ACRlfzKP5ri44Aqel(ByVal e As Foxtable.ControlEventArgs)
        ' Only the 保存标记 control value is set here; nothing is written to a table.
        e.Form.Controls("保存标记").value = 1


    End Sub

#End Region
#End Region


End Module
