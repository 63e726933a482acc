' Event handlers for several Foxtable forms, each finding its grid by the form's name plus a
' suffix such as "_Table1", so renaming a form or table breaks the lookup. Load handlers set
' filters, sort orders, load conditions and column captions on those grids. Text-change handlers
' rebuild row filters from typed text. Click handlers open other forms, export grids to Excel or
' run named functions. Some click handlers pass values to the form they open through shared Vars
' entries, which they set before calling Open.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    '窗体加载
    Public Sub Avgox9BkJN5DdPTf4(ByVal e As Foxtable.FormEventArgs)
        ' The pipe-separated string alternates column names and widths, so 部门 gets 120, 发布时间 80
        ' and 启用 40.
        OO_00oOO.Tables(e.Form.Name & "_Table2").SetColVisibleWidth("部门|120|职位|120|发布时间|80|启用|40")
        ' Only enabled rows are kept, and the newest 发布时间 comes first.
        OO_00oOO.Tables(e.Form.Name & "_Table2").Filter = "启用 = 'true'"
        OO_00oOO.Tables(e.Form.Name & "_Table2").Sort = "发布时间 desc"
        OO_00oOO.Tables(e.Form.Name & "_Table3").Filter = "启用 = 'true'"
        OO_00oOO.Tables(e.Form.Name & "_Table3").SetColVisibleWidth("部门|120|职位|120|发布时间|80|启用|40")
        OO_00oOO.Tables(e.Form.Name & "_Table3").Sort = "发布时间 desc"

    End Sub

    '文本改变
    Public Sub ABfJCoXdeine4R3Em(ByVal e As Foxtable.ControlEventArgs)
        ' Single quotes are doubled so that text such as O'Neil becomes O''Neil and cannot end the
        ' string literal inside the filter expression.
        Dim Searchtxt As String = Replace(e.Form.Controls("a").text, "'", "''")
        ' A row matches when either the employee number or the name contains the typed text
        ' anywhere.
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "员工编号 like '%" & Searchtxt & "%' Or 员工姓名 Like '%" & Searchtxt & "%'"
        OO_00oOO.Tables(e.Form.Name & "_Table1").Sort = "归属年 desc,归属月 desc,员工编号 asc,开始日期 asc"

    End Sub

    '窗体加载后
    Public Sub AcqzJP4flIxoR4uSa(ByVal e As Foxtable.FormEventArgs)
        ' The value is copied only when it is greater than zero, so zero or a negative value
        ' leaves the id control unchanged.
        If OO_00oOO.Vars("窗口传递参数数字") > 0 Then
            e.Form.Controls("id").Value = OO_00oOO.Vars("窗口传递参数数字")
        End If
    End Sub

    '点击
    Public Sub Aofa0EJiQHaoAMNfT(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()

    End Sub

    '点击
    Public Sub AxDHJanV0Cm2O7G6H(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    '勾选
    Public Sub Ax7XJiMpytPwy2yJS(ByVal e As Foxtable.ItemCheckEventArgs)

    End Sub

    '点击
    Public Sub A2CJcTOhAOEegXk3T(ByVal e As Foxtable.ControlEventArgs)
        '如果内存数据表中不存在一级流向库，则加载
        If Not OO_00oOO.DataTables.Contains("内部表_内勤计算_一级流向") Then OO_00oOO.DataTables.Load("内部表_内勤计算_一级流向")

        '打开一级流向商务流向窗口
        OO_00oOO.Forms.Item("商务模块_流向管理_一级到二级流向规则").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    '窗体加载
    Public Sub AS7UOmhyBxZL2wuf1(ByVal e As Foxtable.FormEventArgs)

        ' Going back 17 days picks the pay period: on the 17th or earlier the period is the
        ' previous month, and from the 18th on it is the current month.
        Dim nowTime As DateTime = Now()
        Dim monthDate As DateTime = nowTime.AddDays(-17)
        Dim yearNum As Integer = monthDate.Year
        Dim monthNum As Integer = monthDate.Month

        Dim mySql As String

        ' The second SELECT supplies a constant withholding type and maps the rent columns onto
        ' the same six result columns. UNION also removes rows that are exact duplicates across
        ' both sources. Year and month are compared as quoted text.
        mySql = "Select staffId As 员工编号,staffName As 员工姓名,withholdingType As 其他代扣类型,withholdingMoney As 其他代扣金额,belongedYear as 年,belongedMonth as 月 from ralrinor_hr_paymentStaff_record_otherWithholding " &
                " where belongedYear = '" & yearNum & "' and belongedMonth = '" & monthNum & "'" &
                " union Select staffId,staffName,'办事处租押金',moneyTotal,rentYear,rentMonth from ralrinor_sales_dormPerson_rent" &
                " where rentYear ='" & yearNum & "' and rentMonth = '" & monthNum & "'"

        OO_00oOO.Tables(e.Form.Name & "_Table1").Fill(mySql, "精武门最高数据源", True)
    End Sub

    '点击
    Public Sub AQlyAkFKMQf0rjGku(ByVal e As Foxtable.ControlEventArgs)
        ' Runs whatever button2's click handler does, as if the user had pressed it.
        e.Form.Controls("button2").PerformClick

    End Sub

    '弹出
    Public Sub AWsXeeqgkkiCghAOh(ByVal e As Foxtable.ControlEventArgs)
        ' 初签 enables only the probation fields and 续签 enables only the contract-term fields. Any
        ' other text leaves every control in its current state.
        If e.Form.Controls("劳动合同签订类别").text = "初签" Then
            e.Form.Controls("合同到期日期").Enabled = False
            e.Form.Controls("合同期限").Enabled = False
            e.Form.Controls("试用到期日期").Enabled = True
            e.Form.Controls("试用期限").Enabled = True

        ElseIf e.Form.Controls("劳动合同签订类别").text = "续签" Then
            e.Form.Controls("试用到期日期").Enabled = False
            e.Form.Controls("试用期限").Enabled = False
            e.Form.Controls("合同到期日期").Enabled = True
            e.Form.Controls("合同期限").Enabled = True
        End If

    End Sub

    '点击
    Public Sub A5hvE3CV82vVDkPVX(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Functions.Execute("打开窗口通用方法", "物料管理_变更物料档案", 2)

    End Sub

    '点击
    Public Sub AopUmPivGMTyaW5Ku(ByVal e As Foxtable.ControlEventArgs)
        ' The two pipe lists pair up by position: 员工姓名 fills 收货人, 公司电话 fills 收货人电话 and 通讯地址 fills
        ' 收货地址, so both lists must stay the same length and order.
        OO_00oOO.Vars("通用模块_传递窗口名称") = "商务模块_畅点领料_新增领料"
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工姓名|公司电话|通讯地址"
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "收货人|收货人电话|收货地址"
        OO_00oOO.Forms.Item("商务模块_收货人查询").Open(Integer.MaxValue, Integer.MaxValue)

    End Sub

    '点击
    Public Sub AjlIaLcUlND4YZ3S7(ByVal e As Foxtable.ControlEventArgs)
        ' If the dialog is cancelled, nothing is exported.
        Dim Dlg As New SaveFileDialog

        Dlg.Filter = "Excel文件|*.xls"
        If Dlg.ShowDialog() = DialogResult.OK Then
            Dim Flagsb As New Foxtable.SaveExcelFlags

            Flagsb.RowNumber = True
            Flagsb.CellStyle = True
            ' Only visible columns are written, with row numbers and cell styles. The saved file
            ' is then opened with its associated program.
            Flagsb.VisibleOnly = True
            OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(Dlg.FileName, "Sheet1", Flagsb)

            Dim p As New Foxtable.Process
            p.File = Dlg.FileName
            p.Start()
        End If
    End Sub

    Public Sub Ajrios9tCDTNlPiZC(ByVal e As Foxtable.ControlEventArgs)
        ' Empty text sets the always-true filter 1=1, which shows every row. Otherwise a row
        ' matches when any of the four name or salesperson columns contains the text.
        If e.Sender.Text <> "" Then
            OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "fullName like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' or firstSalor like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' or secondSalor like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' or thirdSalor like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' "
        Else
            OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "1=1 "
        End If
    End Sub

    '点击
    Public Sub APcIuCjEHgqtdpjiC(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Vars("通用模块_传递窗口名称") = "权限管理中心"
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名|角色|权限|授权"
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "员工编号目标|员工姓名目标|角色目标|权限目标|授权目标"
        OO_00oOO.Forms.Item("通用模块_人员信息_查询").Open(Integer.MaxValue, Integer.MaxValue)

    End Sub

    '点击
    Public Sub AHcLthgNS7RZSGYKp(ByVal e As Foxtable.ControlEventArgs)
        ' The target table name is set before the import form opens. After that, the clicked
        ' button's image is changed.
        OO_00oOO.Vars("通用模块_数据导入_表名") = "商务模块_商业流向数据_临时表"
        OO_00oOO.Forms.Item("通用模块_数据导入").Open(Integer.MaxValue, Integer.MaxValue)

        e.Form.Controls(e.Sender.name).image = OO_00oOO.GetImage("select.png")

    End Sub

    '点击
    Public Sub ABAuv2S0TS8eTPjM4(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("归零").performClick()

    End Sub

    '弹出
    Public Sub AkiVYIzm39OcJGHr1(ByVal e As Foxtable.ControlEventArgs)
        Dim bro As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")

        ' The map image is centred on the same coordinates as its marker, at 500 by 500 pixels and
        ' zoom 16.
        bro.Address = "https://api.tianditu.gov.cn/staticimage?center=116.3974000000000,39.909300000000000&markers=116.3974000000000,39.909300000000000&width=500&height=500&zoom=16&layers=vec_c,cva_c&tk=YOUR_TIANDITU_KEY"

    End Sub

    '窗体加载后
    Public Sub AQenxUq2YoEf3iH6a(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("窗口传递参数文本").text = OO_00oOO.Vars("窗口传递参数文本")
        Dim tbl As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")

        ' A null beClosed counts as open. The condition takes effect only when Load runs after it.
        tbl.DataTable.LoadFilter = "beClosed = 0 or beClosed is null"
        tbl.DataTable.Load()
        tbl.Sort = "cInvName"

        ' The two arrays pair by index, so cInvId gets the caption 物料编号. They must keep the same
        ' length, or the loop reads past the end of newHeader.
        Dim colNames() As String = {"cInvId", "cInvName", "cInvStd", "alias", "cInvUnit", "cInvUnit2", "cInvUnit2Num", "isBatch", "remarks"}
        Dim newHeader() As String = {"物料编号", "物料名称", "规格型号", "别称", "主单位", "第二单位", "比例", "是否批次相关", "备注"}
        Dim i As Integer
        For i = 0 To colNames.Length - 1
            OO_00oOO.Tables(e.Form.Name & "_Table1").Cols(colNames(i)).Caption = newHeader(i)
        Next

        ' Rebuilds the header after the captions change so that the grid shows the new text.
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()

    End Sub

    '点击
    Public Sub Ayq2AsvYrRuOhrgu5(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("Button1").enabled = "True" Then
            ' Clearing goes ahead only when Button1 is enabled and ZMQX returns True for this key.
            If OO_00oOO.Functions.Execute("ZMQX", "【招聘_人才中心_简历库_清除信息】") = True Then
                Dim dr As DialogResult

                dr = MessageBox.Show("是否确认清除该数据?", "确认", MessageBoxButtons.OKCancel)
                ' Cancel leaves before any change. OK clears 视频负责人 on the current row of that
                ' table.
                If dr = DialogResult.OK Then
                Else
                    Exit Sub
                End If
                OO_00oOO.tables("V招聘模块_招聘人才库").current("视频负责人") = ""

            End If
        End If
    End Sub

    '点击
    Public Sub A8Vk1smhplyQqyjUP(ByVal e As Foxtable.ControlEventArgs)
        Dim id As Integer = e.Form.Controls("_Identify").value

        OO_00oOO.Functions.Execute("添加到待入职", id)

    End Sub

    '窗体加载后
    Public Sub ABkKwtEgxbfgR6Gfd(ByVal e As Foxtable.FormEventArgs)

        ' Both Vars must match. Otherwise the table keeps whatever it loaded by default.
        If OO_00oOO.Vars("通用模块_传递窗口名称") = "代表管理" And OO_00oOO.Vars("窗口传递参数") = "显示待分配协调的销售人员" Then
            ' Keeps in-service sales staff who have no coordinator, where a null and an empty
            ' string both count as missing.
            OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 职员身份 ='销售' and (协调人员 is null or 协调人员='') and 雇佣状态='在职'  "
            OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
        End If

    End Sub

    '弹出
    Public Sub AfmKIhKkHBeyTRaLG(ByVal e As Foxtable.ControlEventArgs)
        Dim Dlg As New SaveFileDialog

        Dlg.Filter = "Excel文件|*.xls"
        Dlg.FileName = "二号单标准" & Format(Now, "yyyyMMddHHmmss")
        If Dlg.ShowDialog = DialogResult.OK Then

            Dim Flagsb As New Foxtable.SaveExcelFlags

            Flagsb.RowNumber = True
            Flagsb.CellStyle = True
            Flagsb.VisibleOnly = True
            OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(Dlg.FileName, "Sheet1", Flagsb)

            Dim p As New Foxtable.Process
            p.File = Dlg.FileName
            p.Start()
        End If
    End Sub

    '文本改变
    Public Sub AhWriaAdansXCY8rC(ByVal e As Foxtable.ControlEventArgs)
        Dim Searchtxt As String = e.Sender.text

    End Sub

    '文本改变
    Public Sub A5bznUzr2jrraIucD(ByVal e As Foxtable.ControlEventArgs)
        Dim Searchtxt As String = Replace(e.Sender.text, "'", "''")
        ' Quotes are doubled as above, and the text is matched against five location and name
        ' columns.
        OO_00oOO.Tables(e.Form.Name & "_table2").Filter = "  province  like '%" & Searchtxt & "%'  or city  like '%" & Searchtxt & "%' or fullname  like '%" & Searchtxt & "%' or alias like '%" & Searchtxt & "%'or shortname like '%" & Searchtxt & "%'"

    End Sub

    '点击
    Public Sub AhiMJ7TIoqovebvqZ(ByVal e As Foxtable.ControlEventArgs)
        ' Reloads all rows that have an identity value, then filters them by hospital name from
        ' textbox1.
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " _Identify is not null "
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "  终端医院名称  like '%" & Replace(e.Form.Controls("textbox1").text, "'", "''") & "%'  "
    End Sub

    '点击
    Public Sub AbqLtiiqDIlz91nJx(ByVal e As Foxtable.ControlEventArgs)
        ' Clears any load condition before reloading, so every row is fetched.
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load()

    End Sub

    '文本改变
    Public Sub AOWqghGcvi6eNau7R(ByVal e As Foxtable.ControlEventArgs)
        Dim searchTxt As String = Replace(e.Sender.text, "'", "''")
        Dim filterText As String
        Dim colNames() As String = {"storageName"}

        For Each colName As String In colNames
            ' Each column adds a leading " or ". An unassigned String concatenates as empty in VB.
            filterText = filterText & " or " & colName & " like '%" & searchTxt & "%'"
        Next

        ' The trims remove the surrounding spaces and the leading o and r: " or storageName like
        ' '%a%'" becomes " storageName like '%a%'". The remaining leading space is harmless in the
        ' filter. The text ends with a quote, so nothing is trimmed from the end.
        filterText = filterText.Trim().Trim("o"c).Trim("r"c)

        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = filterText
    End Sub

    '点击
    Public Sub AuIx2qP6UHyn3Vwem(ByVal e As Foxtable.ControlEventArgs)
        ' Appends a new row to the form's grid.
        OO_00oOO.Tables(e.Form.Name & "_Table1").AddNew()

    End Sub

    '点击
    Public Sub ANfCMt4FqTX5mk5yl(ByVal e As Foxtable.ControlEventArgs)
        Dim yearNum As Integer = e.Form.Controls("年").value
        Dim monthNum As Integer = e.Form.Controls("月").value
        ' Selects in-service staff whose birth month equals the chosen month, ordered by hire
        ' date. Both settings must be in place before Load.
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "  month(出生日期)  = " & monthNum & " and  雇佣状态='在职' "
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load()

    End Sub

End Module
