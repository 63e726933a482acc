' Event handlers for Foxtable forms and controls, each working on the tables, controls and global
' Vars of the form that raised it. Handlers pass data through Vars("窗口传递参数文本") and Vars("传递窗口名称"):
' a button handler stores a value and then opens a second form, whose load handler reads it back,
' so the value must be stored before that form opens. Most table access builds the name from
' e.Form.Name plus a suffix such as "_Table1", so a handler only works on a form that holds such a
' table. Option Compare Text makes the string = and <> tests below case-insensitive.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' With viewangle 270, currentAngle is (270-180)/180*π = π/2, so the cosine is about 0 and the
    ''' sine is 1. The bitmap is therefore H wide and W high. For example, a 400x300 image gives
    ''' nwidth 300 and nheight 400. The translate to (0, 400) followed by the 270° rotation maps
    ''' each source point (x, y) to (y, 400-x), which turns the picture a quarter turn
    ''' counter-clockwise inside the new bitmap.
    ''' </summary>
    Public Sub AoZGjh3VP1Nyp7rU0(ByVal e As Foxtable.ControlEventArgs)
        Dim mypic As Foxtable.WinForm.PictureBox
        ''旋转图片
        Dim currentAngle As Double
        ' The form must hold a picture box named "p1" that already has an image, because im.Width
        ' is read before any check.
        mypic = e.Form.Controls.Item("p1")
        Dim im As System.Drawing.Image
        im = mypic.Image
        ''定义方向
        Dim viewangle As Object = 270
        '计算角度
        currentAngle = (viewangle - 180) / 180 * Math.PI
        '计算旋转之后所占区域
        Dim nwidth As Integer = im.Width * Math.Cos(currentAngle) + im.Height * Math.Sin(currentAngle)
        '计算图片高度
        Dim nheight As Integer = im.Width * Math.Sin(currentAngle) + im.Height * Math.Cos(currentAngle)
        '生成位图
        Dim newimage As New System.Drawing.Bitmap(nwidth, nheight, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Dim grap As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(newimage)
        '移动到中心坐标点

        grap.TranslateTransform(im.Width * Math.Cos(currentAngle), nheight)
        ''旋转
        grap.RotateTransform(viewangle)
        ' The image is drawn at its original size, so only the transforms above decide where it
        ' lands.
        grap.DrawImage(im, New Rectangle(0, 0, im.Width, im.Height))
        ' The Graphics object is released before the bitmap is shown. The old image is disposed
        ' only after the picture box points at the new one.
        grap.Dispose()
        mypic.Image = newimage
        im.Dispose()
    End Sub

    Public Sub ANgeFoZv0BHJM3XwC(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "生产_PLC监控_报警记录", 1)
    End Sub

    Public Sub A3zZASI1wmWHZO0JU(ByVal e As Foxtable.ControlEventArgs)
        Dim yearVar As String = e.Form.Controls("y").value
        Dim monthVar As String = e.Form.Controls("m").value
        ' Val turns non-numeric text into 0, so a blank year or month asks for year or month 0.
        ' The filter is applied when Load runs on the next line, which replaces the loaded rows
        ' with the matching ones.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "职员身份='非销售' and datepart(year,离职日期) =" & Val(yearVar) & " and datepart(month,离职日期) = " & Val(monthVar)
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    ''' <summary>
    ''' Defaults the period to the current year and month. staffId is filled only when a calling
    ''' handler left a non-empty parameter; an empty one leaves the control untouched.
    ''' </summary>
    Public Sub Ax92UKtJBH2rlz7Ga(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("belongedYear").value = Now.Year
        e.Form.Controls("belongedMonth").value = Now.Month
        Dim codes As String = Vars("窗口传递参数文本")
        If codes = "" Then
        Else
            e.Form.Controls("staffId").text = codes
        End If

    End Sub


    Public Sub AuJXqvGMoEU12nXC2(ByVal e As Foxtable.ControlEventArgs)
        Dim codes, name As String
        ' With no selected row there is nothing to pass on, so the handler stops before reading
        ' any items.
        If Tables(e.Form.Name & "_Table3").Current Is Nothing Then
            Return
        End If
        codes = Tables(e.Form.Name & "_Table3").Current.Item("工号")
        name = Tables(e.Form.Name & "_Table3").Current.Item("员工姓名")
        ' The parameter is stored as 新增|工号|姓名 before the checks below run, so it stays set even if
        ' the user declines the prompt.
        Vars("窗口传递参数文本") = "新增" & "|" & codes & "|" & name

        ' Or evaluates both sides. Either blank value blocks opening the edit form.
        If codes = "" Or name = "" Then
            MessageBox.Show("请先选择需要添加固休日的人员！")
        Else
            Dim r As DialogResult
            r = MessageBox.Show("是否要为【" + name + "】添加固休日？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If r = DialogResult.Yes Then
                Forms("代表管理_业务员固休日_编辑").Show()
            End If
        End If

    End Sub


    Public Sub AyvrnBrkLsCg7dNAr(ByVal e As Foxtable.FormEventArgs)
        Dim name As String
        Dim mytreeview As Foxtable.WinForm.TreeView

        name = Vars("窗口传递参数文本")
        ' The parameter text is converted implicitly to a number for SelectedIndex, so the caller
        ' must store numeric text such as "3".
        e.Form.Controls("TabControl1").SelectedIndex = name
        If e.Form.Controls("TabControl1").SelectedIndex = 3 Then
            ' On tab 3, the caller must also have stored in Vars("传递窗口名称") the name of an open
            ' form whose treeview1 has a selected node. Otherwise SelectedNode is Nothing and
            ' reading its Text fails.
            mytreeview = Forms(Vars("传递窗口名称")).Controls("treeview1")

            e.Form.Controls("fullname4").text = CType(mytreeview.SelectedNode, Foxtable.CustomTreeNodeProperty).Text

        End If
    End Sub

    Public Sub A3czzKGhbhsQtrSWP(ByVal e As Foxtable.ControlEventArgs)
        Dim cTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' Doubling each single quote keeps a staffId that contains ' inside the quoted literal of
        ' the load filter.
        cTable.DataTable.LoadFilter = "o.staffId = '" & Replace(CStr(e.Form.Controls("staffId").text), "'", "''") & "'"
        cTable.DataTable.Load()
        ' Sorting runs after Load, so the newly loaded rows are ordered by year and then by month.
        cTable.Sort = "sYear asc,sMonth asc"
    End Sub

    Public Sub ATRrVCB29wYkMZO3i(ByVal e As Foxtable.ControlEventArgs)
        ' The result of the ZMQX function is used as a yes/no answer. Only a true result reaches
        ' the line that shows the mail window.
        If Functions.Execute("ZMQX", "系统_维护_日常运维_开通邮箱") Then

        Else
            MsgBox("你没有权限")
            Return
        End If


        Forms("网络管理邮箱管理").Show()
    End Sub

    Public Sub AgzAysYSeJ3KVxiBh(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("result").value = 0

    End Sub

    Public Sub ANLQFNyYmQlAKCbm6(ByVal e As Foxtable.ControlEventArgs)
        ' Filter works on rows already loaded. The same escaped text is matched as a substring in
        ' four columns. An empty box gives Like '%%', which matches any row with a non-null value
        ' in one of those columns.
        Tables(e.Form.Name & "_Table1").Filter = "  员工编号  Like '%" & Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''") & "%'  or 员工姓名  Like '%" & Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''") & "%'  or 公司邮箱  Like '%" & Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''") & "%' or 部门分组  Like '%" & Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''") & "%'   "
    End Sub

    Public Sub AVZ6ZeAVLMnIwRXxF(ByVal e As Foxtable.FormEventArgs)

        '获取传参
        If Vars("窗口传递参数文本") = "" Then
            MessageBox.Show("未识别到参数！")
            e.Form.Close()
            Return
        End If

        ' The parameter is placed unquoted, so it must be numeric text. For example, "15" gives
        ' the filter wId=15.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "wId=" & Vars("窗口传递参数文本")
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        ''将参数显示到text
        e.Form.Controls("物资id").Value = Vars("窗口传递参数文本")
    End Sub

    Public Sub AGcoJyuB2VUtZNsZH(ByVal e As Foxtable.ControlEventArgs)
        MessageBox.Show("无权限")
    End Sub

    Public Sub ArEc7S4u7Y0gQFCCr(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售报表_年度人员盘点记录").Show()
    End Sub

    Public Sub AjUNlk6eotGapXP9P(ByVal e As Foxtable.FormEventArgs)
        Dim table As Foxtable.Table
        table = Tables(e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", table.Name)
        ' The two styles are registered before Load, so rows that refer to them by name can use
        ' them as soon as they appear.
        table.DataTable.AddUserStyle("已调用", Color.Lime, Color.Black)
        table.DataTable.AddUserStyle("作废", Color.Gray, Color.Black)
        table.DataTable.LoadFilter = "id is not null"
        table.DataTable.Load()
    End Sub

    Public Sub AlVuUUYF51bFIPoNW(ByVal e As Foxtable.ControlEventArgs)
        ' Reject drops the unsaved edits of the current row before the form closes. If the table
        ' has no current row, the call is made on Nothing and throws.
        Tables("销售模块_有问必答").Current.Reject()
        e.Form.Close()
    End Sub

    Public Sub AJfMMxZeocerV6q44(ByVal e As Foxtable.FormEventArgs)
        Dim oldName(), newName() As String
        oldName = New String() {"sCardNum", "sAssetNum", "sAssetName", "sCompanyName", "changeType", "changeDes", "createTime"}
        newName = New String() {"卡片编号", "固定资产编号", "固定资产名称", "所属公司", "修改类型", "修改描述", "修改时间"}
        ' oldName and newName are parallel arrays: index i in one pairs with index i in the other,
        ' so both arrays must keep the same length and order.
        For i As Integer = 0 To oldName.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(oldName(i)).Caption = newName(i)
        Next
        ' BuildHeader rebuilds the header from the captions just set.
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()

        Tables(e.Form.Name & "_Table1").Sort = "createTime desc"
    End Sub

    Public Sub A71Vh7B3V47AhFRmz(ByVal e As Foxtable.ControlEventArgs)

        ' Not (x <> "") is true when the customer code is blank, so no folder name would be
        ' available.
        If Not (Tables("商务模块_客户档案").Current.Item("客户编号") <> "") Then

            System.Windows.Forms.MessageBox.Show("尚未填写客户档案编号!")
        Else
            Dim mysshc As Foxtable.FTPClient

            mysshc = New Foxtable.FTPClient()
            mysshc.Host = "203.0.113.10"
            mysshc.Account = "ftp_user"
            mysshc.Password = "<FTP_PASSWORD>"
            mysshc.Port = 22
            mysshc.RootDir = "/files.example/web2015/sysfile/客户档案/"
            Dim dlg As New OpenFileDialog
            '设置筛选器
            dlg.Filter = "*|*.*"

            If dlg.ShowDialog() = DialogResult.OK Then
                Dim f As String = dlg.FileName
                ' The customer-code folder is made under the base RootDir before RootDir moves
                ' into it on the next step.
                mysshc.MakeDir(Tables("商务模块_客户档案").Current.Item("客户编号"))
                If f <> "" Then

                    mysshc.RootDir = "/files.example/web2015/sysfile/客户档案/" & Tables("商务模块_客户档案").Current.Item("客户编号") & "/"
                    If mysshc.Upload(f) Then
                        ' 附件 holds file names joined by "|". For example, "a.pdf" becomes
                        ' "a.pdf|b.jpg" after a second upload.
                        If Tables("商务模块_客户档案").Current.Item("附件") = "" Then

                            Tables("商务模块_客户档案").Current.Item("附件") = FileSys.GetName(f)
                        Else
                            Tables("商务模块_客户档案").Current.Item("附件") = Tables("商务模块_客户档案").Current.Item("附件") & "|" & FileSys.GetName(f)

                        End If

                        e.Form.Controls("ComboBox1").Enabled = False
                        e.Form.Controls("textbox1").Enabled = False
                        e.Form.Controls("textbox2").Enabled = False

                    Else

                        MessageBox.Show("上传证照文件失败!", "提示", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' A failed upload leaves the handler here, so the refresh and list update
                        ' below are skipped.
                        Exit Sub

                    End If

                End If

                ' Raising CurrentChanged reruns whatever reacts to that table's current row, so
                ' other views pick up the new 附件 value.
                Tables("商务模块_客户管理_Table1").RaiseCurrentChanged()

                ' The same "|"-joined text is used as the list's items, so each uploaded name
                ' appears as one entry.
                e.Form.Controls("ListBox1").ComboList = Tables("商务模块_客户档案").Current.Item("附件")



            End If
        End If

    End Sub

    Public Sub AWccyMDsRW5c4p4H1(ByVal e As Foxtable.FormEventArgs)
        ' Each table is loaded only if it is not already present, so reopening the form does not
        ' load it again.
        If Not DataTables.Contains("商务模块_公司发货数据") Then
            DataTables.Load("商务模块_公司发货数据")
        End If

        '加载品名矫正表
        If Not DataTables.Contains("商务模块_品名矫正") Then
            DataTables.Load("商务模块_品名矫正")
        End If

        e.Form.BaseForm.WindowState = System.Windows.Forms.FormWindowState.Maximized
        e.Form.BaseForm.ShowInTaskbar = True
    End Sub

    Public Sub AnMkeR1HmyEccNaec(ByVal e As Foxtable.ControlEventArgs)
        Dim mytreeview As Foxtable.WinForm.TreeView
        Dim sType As Integer

        mytreeview = e.Form.Controls("treeview1")
        If mytreeview.SelectedNode Is Nothing Then
            MsgBox("请先选择要添加的父节点类型")
        Else
            ' CType to Integer throws if the node's Name is not numeric text.
            sType = CType(mytreeview.SelectedNode, Foxtable.CustomTreeNodeProperty).Name
            ' Both Vars are set before Show, so the edit form's load handler can read them.
            Vars("窗口传递参数文本") = "1"
            Vars("传递窗口名称") = e.Form.Name
            Forms("设备管理_管理组管理_编辑").Show()

        End If
    End Sub

    Public Sub Aw2gcnEzMnjKFWajF(ByVal e As Foxtable.ControlEventArgs)
        ' The window name is stored before the authorization form opens so that form can tell
        ' which feature asked.
        Vars("窗口") = "销售提成管理"
        Forms("通用窗口主管授权").Open()

    End Sub

    Public Sub A9n1yqZZM7O9qH4YD(ByVal e As Foxtable.ControlEventArgs)

        Dim mysfd As New SaveFileDialog
        mysfd.Filter = "Excel文件|*.xls"

        If mysfd.ShowDialog() = DialogResult.OK Then
            '调用保存Excel方法，
            Dim myflag As New Foxtable.SaveExcelFlags
            myflag.RowNumber = True
            myflag.CellStyle = True
            myflag.VisibleOnly = True
            ' The flags export row numbers and cell styles, and only the visible rows and columns.
            ' The file is then opened with Process.
            Tables(e.Form.Name & "_Table2").SaveExcel(mysfd.FileName, "", myflag)

            Dim myp As New Foxtable.Process
            myp.File = mysfd.FileName
            myp.Start()
        End If
    End Sub

    Public Sub AdWlSIracXa4TAuEi(ByVal e As Foxtable.ControlEventArgs)

        Dim belong_company As String
        Dim belong_type As String
        Dim total As String

        Dim tbl As Foxtable.Table
        tbl = Tables(e.Form.Name & "_Table1")

        For Each c As Foxtable.Col In tbl.Cols
            ' Each numeric column is appended after a comma, for example ",a,b". Trim(",") then
            ' strips the leading comma, leaving "a,b".
            If c.IsNumeric Then total = total & "," & c.Name
        Next
        total = total.Trim(",")

        ' Old groups are cleared first, so running the handler again does not stack duplicate
        ' subtotal levels.
        tbl.SubtotalGroups.Clear()
        tbl.GroupAboveData = True
        tbl.TreeVisible = True
        tbl.SpillNode = True

        Dim totalGroup As New Foxtable.SubtotalGroup()
        '定义聚合方式
        totalGroup.Aggregate = Foxtable.AggregateEnum.Count
        '分组列
        totalGroup.GroupOn = "paymentDepartment"
        '累计列
        totalGroup.TotalOn = total
        '设置分组行单元格的显示
        totalGroup.Caption = "{0}"
        '添加到分组集合
        tbl.SubtotalGroups.Add(totalGroup)


        Dim totalGroup2 As New Foxtable.SubtotalGroup()
        '定义聚合方式
        totalGroup2.Aggregate = Foxtable.AggregateEnum.Count
        '分组列
        totalGroup2.GroupOn = "staffType"
        '累计列
        totalGroup2.TotalOn = total
        '设置分组行单元格的显示
        totalGroup2.Caption = "{0}"
        '添加到分组集合
        tbl.SubtotalGroups.Add(totalGroup2)

        Dim totalGroup3 As New Foxtable.SubtotalGroup()
        '定义聚合方式
        totalGroup3.Aggregate = Foxtable.AggregateEnum.Count
        '分组列
        totalGroup3.GroupOn = "belongedCompanyType"
        '累计列
        totalGroup3.TotalOn = total
        '设置分组行单元格的显示
        totalGroup3.Caption = "{0}"
        '添加到分组集合
        tbl.SubtotalGroups.Add(totalGroup3)

        tbl.Subtotal()

        ' Count(True) and Rows(i, True) include group rows. The Compute filters treat level 0 as
        ' belongedCompanyType, level 1 as staffType and level 2 as paymentDepartment. belong_type
        ' and belong_company keep their values from the last parent row, so each child row's count
        ' is scoped to the parents above it. For example, a level-0 row "A" becomes "A 合计:12人"
        ' when 12 rows have belongedCompanyType 'A'.
        For i As Integer = 0 To tbl.Rows.Count(True) - 1
            Dim r As Foxtable.Row = tbl.Rows(i, True)
            If r.IsGroup Then
                If r.Level = 0 Then
                    belong_type = r.Item("staffId")
                    r.Item("staffId") = belong_type & " 合计:" & tbl.Compute("count(staffId)", "belongedCompanyType ='" & belong_type & "'") & "人"
                ElseIf r.Level = 1 Then
                    belong_company = r.Item("staffId")
                    r.Item("staffId") = belong_company & " 合计:" & tbl.Compute("count(staffId)", "belongedCompanyType ='" & belong_type & "' and staffType ='" & belong_company & "'") & "人"
                ElseIf r.Level = 2 Then
                    total = r.Item("staffId")
                    r.Item("staffId") = total & " 合计:" & tbl.Compute("count(staffId)", "belongedCompanyType ='" & belong_type & "' and staffType ='" & belong_company & "' And paymentDepartment ='" & total & "'") & "人"
                End If
            End If
        Next
    End Sub

    Public Sub AGj8aFBan6AAjgKXx(ByVal e As Foxtable.FormEventArgs)
        Dim planType As String
        Dim drugType As String
        Dim code As String = Vars("窗口传递参数文本")
        ' The parameter must have the form year|drugType. Fewer than two "|"-separated parts make
        ' index 1 fail.
        e.Form.Controls("planYear").value = code.Split("|")(0)
        e.Form.Controls("drugType").text = code.Split("|")(1)

        drugType = e.Form.Controls("drugType").text
        ' The drug type picks the plan form. For example, 畅皓 selects 销量计划数_畅皓.
        If drugType = "畅迪" Then
            planType = "销量计划数"
        ElseIf drugType = "畅皓" Then
            planType = "销量计划数_畅皓"
        ElseIf drugType = "点刺" Then
            planType = "销量计划数_点刺"
        End If
        ' The staff fields are read from the current row of that form's _Table2, so the form must
        ' be open. Otherwise this form shows an error and closes.
        If Forms(planType).Opened = True Then
        Else
            MsgBox("错误")
            e.Form.Close()
            Return
        End If
        e.Form.Controls("员工编号").text = Tables(planType & "_Table2").Current.Item("staffId")
        e.Form.Controls("员工姓名").text = Tables(planType & "_Table2").Current.Item("staffName")
    End Sub
End Module
