' Event handlers for Foxtable forms, each working on the firing form's controls, its "<form
' name>_Table1" table, named tables, or the shared Vars store. Several handlers build filter
' strings from typed text, doubling single quotes before the text goes into LIKE patterns. They
' assign the result to a table's Filter, or to a DataTable's LoadFilter before calling Load.
' Others put parameters into Vars before showing another form, set column captions on form load,
' or drive a drop-down box over 商业公司客户选择窗口_Table1 from key events. Option Compare Text makes
' string comparisons here case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Web
Imports C1.C1Report

Partial Public Module UserCode

    ''' <summary>
    ''' Starts from "1=1 " so each optional clause can be appended with a leading "and" whichever
    ''' inputs are empty. For example, only hname "A'B" gives "1=1 and hospitalName like '%A''B%' ",
    ''' and all inputs empty leaves "1=1 ", which shows every row.
    ''' </summary>
    Public Sub AcvnJq5ywZveAajZZ(ByVal e As Foxtable.ControlEventArgs)
        Dim starttime As String = e.Form.Controls("st").Value
        Dim endtime As String = e.Form.Controls("et").Value
        Dim hname As String = e.Form.Controls("hname").Text
        Dim username As String = e.Form.Controls("username").Text

        Dim strfilter As String = "1=1 "
        If starttime <> "" Then
            strfilter = strfilter & "and createTime>='" & starttime & "' "
        End If
        If endtime <> "" Then
            strfilter = strfilter & "and createTime<='" & endtime & "' "
        End If
        If hname <> "" Then
            strfilter = strfilter & "and hospitalName like '%" & hname.Replace("'", "''") & "%' "
        End If
        If username <> "" Then
            strfilter = strfilter & "and staffName like '%" & username.Replace("'", "''") & "%' "
        End If
        Tables.Item(e.Form.Name & "_Table1").Filter = strfilter
    End Sub
    ''' <summary>
    ''' Fills Vars first and only then shows 实验记录本_通用_数据多选. The two pipe-separated field lists pair
    ''' up by position, so 员工编号 goes to staffIds and 员工姓名 goes to staffNames.
    ''' </summary>
    Public Sub ACQkhpmAE2zK2yyMl(ByVal e As Foxtable.ControlEventArgs)

        Vars.Var("窗口传递查询字段") = "员工编号,员工姓名"

        ' Alternates a field name with a number for each column shown.
        Vars.Var("窗口传递显示字段表头") = "员工编号|100|员工姓名|100"
        Vars.Var("窗口传递查询条件") = " 职员身份='非销售' "

        Vars.Var("通用模块_传递窗口名称") = e.Form.Name
        Vars.Var("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars.Var("通用模块_传递控件接收字段") = "staffIds|staffNames"
        '控件的字段展示形式 ，ids 为ID值 字段|ids，names为name值 字段|names  ，ids,names 为人员下拉框控件存储人员ids 展示人员nam
        Vars.Var("通用模块_传递多选分割符") = ","

        Vars.Var("窗口传递数据表名") = "基础档案_员工"
        Forms.Item("实验记录本_通用_数据多选").Show()
    End Sub

    Public Sub ARghV1Xo2PGRzTkRy(ByVal e As Foxtable.ControlEventArgs)

    End Sub
    '月计划-省
    Public Sub AzjrdgJv6uIhuLL5N(ByVal e As Foxtable.ControlEventArgs)
        ' Builds the province control's drop-down items from the province column of this form's
        ' table.
        e.Form.Controls("province").ComboList = Tables.Item(e.Form.Name & "_Table1").DataTable.GetComboListString("province", "", "")

    End Sub

    '人员需求的修改赋值
    Public Sub A5apMlUHOnvmBCqTv(ByVal e As Foxtable.ControlEventArgs)
        Dim pid As Integer = e.Form.Controls("id").value

        ' Clears read-only on each listed control. Enabling 保存 and disabling 编辑 puts the form into
        ' edit mode until something re-enables 编辑.
        For Each Field In {"job", "requestProvince", "requestCity", "requestPlace", "requestDate", "requestNum", "jobResponsibility", "reason", "remarks", "planArrivalDate", "requestDepartmentChief", "requestAssitHr", "status"}
            e.Form.Controls(Field).readonly = BooleanEnum.False
        Next
        e.Form.Controls("选择人员").enabled = True
        e.Form.Controls("选择招聘责任人").enabled = True
        e.Form.Controls("保存").Enabled = True
        e.Form.Controls("编辑").enabled = False

    End Sub


    '跳转到市场安排总况
    Public Sub AjUeNAF8idg5IwN6D(ByVal e As Foxtable.ControlEventArgs)

        Forms.Item("市场安排总览").Show()

    End Sub

    Public Sub AKHHx4MGwdhIUenrO(ByVal e As Foxtable.FormEventArgs)
        ' Runs the data-source function before the table name is written into the control.
        Functions.Execute("连接黑匣子数据源")
        e.Form.Controls("table_name").text = "bbox_product_info"

    End Sub

    '分中心
    Public Sub AjIeWaUDhzWrKIas1(ByVal e As Foxtable.ControlEventArgs)
        ' strfilter starts as Nothing, which concatenates as empty. With text "x", the loop gives
        ' " or accountType like '%x%' or affiliatedFoundation like '%x%' or shortName like '%x%'".
        ' Trim drops the leading space, Trim("o") drops the "o" and Trim("r") drops the "r",
        ' leaving the leading space before "accountType". New String(2) holds three items, indices
        ' 0 to 2.
        Dim hname As String = e.Sender.text
        Dim strfilter As String
        Dim columnlist As String() = New String(2) {"accountType", "affiliatedFoundation", "shortName"}

        For Each Field In columnlist
            strfilter = strfilter & " or " & Field & " like '%" & hname.Replace("'", "''") & "%'"
        Next
        strfilter = strfilter.Trim.Trim("o").Trim("r")
        Tables.Item(e.Form.Name & "_Table1").Filter = strfilter
    End Sub
    '工作量统计 列表设置表头
    Public Sub ACo9JQukpX3GLA5Lo(ByVal e As Foxtable.FormEventArgs)
        ' field and fieldname are parallel arrays matched by index i. Both need the same length,
        ' or the loop reads past the end of fieldname.
        Dim worktab As Table = Tables.Item(e.Form.Name & "_Table1")

        Dim field() As String = {"staffId", "status", "createTime"}
        Dim fieldname() As String = {"员工编号", "状态", "申请日期"}
        Dim i As Integer
        For i = 0 To field.Length - 1
            worktab.Cols(field(i)).Caption = fieldname(i)
        Next
        ' Rebuilds the grid header so the new captions appear.
        worktab.DataTable.BuildHeader()

        ' Runs button1's Click handler as if the user had clicked it.
        e.Form.Controls("button1").performClick()
    End Sub

    Public Sub AwLx9W8mIrrfYxrCI(ByVal e As Foxtable.FormEventArgs)
        ' Sets Chinese captions, rebuilds the header, then sorts by province and, within a
        ' province, by city.
        With Tables.Item(e.Form.Name & "_Table1")
            .Cols("province").Caption = "省份"
            .Cols("city").Caption = "城市"
            .Cols("fullname").Caption = "医院名"
            .Cols("officeName").Caption = "科室名称"
            .Cols("marked").Caption = "人员需求级别"
            .BuildHeader()
            .Sort = "province,city"
        End With
    End Sub

    Public Sub Azj2uoceKC1OR05C6(ByVal e As Foxtable.ControlEventArgs)
        Dim hname As String = e.Sender.text
        Dim strfilter As String
        ' Same OR-chain and trimming as the handler above, over four columns; New String(3) holds
        ' indices 0 to 3.
        Dim columnlist As String() = New String(3) {"type1", "type2", "type3", "type4"}

        For Each Field In columnlist
            strfilter = strfilter & " or " & Field & " like '%" & hname.Replace("'", "''") & "%'"
        Next
        strfilter = strfilter.Trim.Trim("o").Trim("r")
        Tables.Item(e.Form.Name & "_Table1").Filter = strfilter
    End Sub

    Public Sub AygjzwgnoJOPZ8q0U(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("label2").text = e.Sender.text
    End Sub

    Public Sub AaMmYGDdiiEQfwj0h(ByVal e As Foxtable.ControlEventArgs)
        ' 合计 is sales minus rebates, e.g. 1000 − 150 = 850.
        e.Form.Controls("合计").value = e.Form.Controls("销售合计").value - e.Form.Controls("返利合计").value
    End Sub

    Public Sub A90jHC1FLRQlyhfrw(ByVal e As Foxtable.ControlEventArgs)
        ' Loads the table before the dialog opens. Each chosen file is written to filePath and
        ' then 数据读取 is clicked, so files are handled one at a time in the dialog's order. Cancel
        ' returns without touching anything.
        Tables.Item(e.Form.Name & "_Table1").DataTable.Load()
        Dim FileExplore As New System.Windows.Forms.OpenFileDialog()
        FileExplore.Filter = "Excel|*.XLSX;*.xls"
        FileExplore.Multiselect = True 'True为多选，False单选
        If FileExplore.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            For Each FileName As String In FileExplore.FileNames
                e.Form.Controls("filePath").Value = FileName
                e.Form.Controls("数据读取").PerformClick()
            Next
        Else
            Exit Sub
        End If
    End Sub

    Public Sub AmCvWyp9r1H9j2J3J(ByVal e As Foxtable.ControlEventArgs)
        Forms.Item("基础档案_组织架构_增加子节点").Open()
    End Sub

    Public Sub AgYmsY2gpX4Q0K3oj(ByVal e As Foxtable.FormEventArgs)
        ' Stores 5 in Vars and copies the same value into wId.
        Vars.Var("窗口传递参数数字") = 5
        e.Form.Controls("wId").value = Vars.Var("窗口传递参数数字")
    End Sub
    Public Sub AJJvONYJrxseaeNQk(ByVal e As Foxtable.ControlEventArgs)
        ' Passes the sender's control name to the lookup function, so one handler can serve
        ' several combo boxes.
        e.Sender.combolist = Functions.Execute("查询公共列表数据值", e.Sender.name)
    End Sub


    Public Sub AiF3zyHeKNsiVxI87(ByVal e As Foxtable.ControlEventArgs)
        Dim strfilter As String = "1=1 "
        If e.Sender.Text <> "" Then
            ' AND binds tighter than OR, so this reads as "(1=1 and staffId like …) or staffName
            ' like …". It matches rows where either column contains the text.
            strfilter += "and staffId like '%" & e.Sender.Text.Replace("'", "''") & "%' or staffName like '%" & e.Sender.Text.Replace("'", "''") & "%' "
        End If
        Tables.Item(e.Form.Name & "_Table1").Filter = strfilter
    End Sub

    Public Sub ABV5Gk91Xf7taVKL9(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub AykSiBskxgAIeP0yZ(ByVal e As Foxtable.ControlEventArgs)

        ' Takes hospital, department and doctor from the current row of 销售模块_客户信息_Table3.
        ' Convert.ToString turns DBNull into "", and quotes are doubled. Only weekly-plan rows
        ' matching all three are loaded.
        DataTables("销售模块_周计划明细表").LoadFilter = " 医院 ='" & Convert.ToString(Tables.Item("销售模块_客户信息_Table3").Current.Item("终端医院名称")).Replace("'", "''") & "' and 科室  = '" & Convert.ToString(Tables.Item("销售模块_客户信息_Table3").Current.Item("科室名称")).Replace("'", "''") & "' and 医生  = '" & Convert.ToString(Tables.Item("销售模块_客户信息_Table3").Current.Item("医生名称")).Replace("'", "''") & "' "

        DataTables("销售模块_周计划明细表").Load()
    End Sub

    Public Sub AFvVt7CuDK1pcEAjl(ByVal e As Foxtable.FormEventArgs)

        ' Goes on only when 固定资产管理 is open, because the values below come from that form's table's
        ' current row; otherwise it shows a message and closes this form.
        If Forms.Item("固定资产管理").Opened Then

        Else
            MsgBox("参数错误")
            e.Form.Close()
            Exit Sub
        End If

        Dim tbN As Table = Tables.Item("固定资产管理_Table1")
        Dim fRow As Row = tbN.Current
        e.Form.Text = fRow.Item("sAssetName") & "备注变更"

        ' The old and new remark controls both start from the current remark.
        e.Form.Controls("sRemarkOld").text = fRow.Item("sRemark")
        e.Form.Controls("sRemark").text = fRow.Item("sRemark")

    End Sub

    Public Sub Ab7kcYV5DSGlt6WYf(ByVal e As Foxtable.ControlEventArgs)
        ' Same list as the province handler above, but written to whichever control raised the
        ' event.
        e.Sender.ComboList = Tables.Item(e.Form.Name & "_Table1").DataTable.GetComboListString("province", "", "")

    End Sub

    Public Sub AdXU6SpfUrdqA6xom(ByVal e As Foxtable.ControlEventArgs)
        ' While the drop-down is open, filters the customer table on the typed text across four
        ' columns. Empty text clears the filter and returns early.
        Dim dropdownbox As WinForm.DropDownBox = DirectCast(e.Sender, WinForm.DropDownBox)
        If dropdownbox.DroppedDown Then
            Dim tbC As Table = Tables.Item("商业公司客户选择窗口_Table1")
            If (dropdownbox.Text = "") Then
                tbC.Filter = ""
                Return
            End If
            Dim stre As String = "'%" & (dropdownbox.Text.Replace("'", "''") & "%'")
            tbC.Filter = "单位名称 Like " & stre & " Or 区域 Like " & stre & " Or 地址 Like " & stre & " Or 联系人 Like " & stre
        End If
    End Sub

    Public Sub AIFF5VyjyrSUxBGos(ByVal e As Foxtable.ControlEventArgs)
        Dim dropdownbox As WinForm.DropDownBox = DirectCast(e.Sender, WinForm.DropDownBox)
        If dropdownbox.DroppedDown Then
            dropdownbox.CloseDropdown(False)
        End If

    End Sub

    ''' <summary>
    ''' Any key press opens the drop-down, so typing starts the search above.
    ''' </summary>
    Public Sub AsjEfrFH3oDyrzoWk(ByVal e As Foxtable.ControlKeyPressEventArgs)
        Dim dropdownbox As WinForm.DropDownBox = DirectCast(e.Sender, WinForm.DropDownBox)
        If Not dropdownbox.DroppedDown Then
            dropdownbox.OpenDropDown()
        End If

    End Sub

    Public Sub AgeRR3gFeoNLVp5te(ByVal e As Foxtable.ControlKeyEventArgs)
        Dim dropdownbox As WinForm.DropDownBox = DirectCast(e.Sender, WinForm.DropDownBox)
        If dropdownbox.DroppedDown Then
            Dim tbC As Table = Tables.Item("商业公司客户选择窗口_Table1")

            ' While open, Up and Down move the customer table's current row. e.Cancel stops the
            ' key from also acting on the text box.
            If e.KeyCode = Keys.Up Then
                tbC.Position -= 1
                e.Cancel = True
            ElseIf e.KeyCode = Keys.Down Then
                tbC.Position += 1
                e.Cancel = True

            End If

        End If
    End Sub
    '物料管理通用窗口
    Public Sub A1liCMiKZuk2yX9OF(ByVal e As Foxtable.ControlEventArgs)
        ' Opens 物料管理_出库选择库存物料 through the shared window-opening function, passing 1.
        Functions.Execute("打开窗口通用方法", "物料管理_出库选择库存物料", 1)

    End Sub
    Public Sub Ao5jOQ1kbavcfxegI(ByVal e As Foxtable.ControlEventArgs)
        ' Loads only rows whose 劳务实习协议到期日期 falls in the chosen year and month, ordered by 员工编号.
        ' For example, 2022 and 3 gives "year(…) = 2022 and month(…) = 3". LoadFilter and
        ' LoadOrder must be set before Load.
        Dim yearN As Integer = e.Form.Controls("年").value
        Dim monthN As Integer = e.Form.Controls("月").value
        Dim tbN As DataTable = Tables.Item(e.Form.Name & "_table1").DataTable

        tbN.LoadFilter = " year(劳务实习协议到期日期)  = " & yearN & " and  month(劳务实习协议到期日期)  = " & monthN & "  "
        Tables.Item(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Tables.Item(e.Form.Name & "_table1").DataTable.Load()

    End Sub


    Public Sub Aplx0tr56sEhWfmzL(ByVal e As Foxtable.ControlEventArgs)


        ' Skips everything when last year's volume is 0, which avoids dividing by zero. With 合计
        ' 130 and 去年销量 100: growth is 0.3, the 30% target is 130, and 0 remains to ship.
        If e.Form.Controls("去年销量").value <> 0 Then

            e.Form.Controls("增长率").value = (e.Form.Controls("合计").Value - e.Form.Controls("去年销量").Value) / e.Form.Controls("去年销量").Value
            e.Form.Controls("月增长30需发货").value = e.Form.Controls("去年销量").value * 1.3
            e.Form.Controls("月增长30还需发货").value = e.Form.Controls("月增长30需发货").value - e.Form.Controls("合计").value
        End If
    End Sub

    Public Sub Ay1cCIGDxh78LJZoz(ByVal e As Foxtable.ControlEventArgs)
        Forms.Item("学校档案_安排情况管理").Show()

    End Sub
    '学校安排添加
    Public Sub A14Jb5O9P1pjgZFIM(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("AFTypeAdd").text = "德清"
    End Sub

    Public Sub AKwJHJmjOkCSSJJtq(ByVal e As Foxtable.ControlEventArgs)
        ' Moves the current row up one place. Missing, top or locked rows are rejected with a
        ' message.
        Dim tbN As Table = Tables.Item(e.Form.Name & "_Table1")
        If tbN.Current Is Nothing Then
            MsgBox("请选中要删除的列")
            Exit Sub
        End If

        If tbN.Current.Index = 0 Then
            MsgBox("当前行已经是最顶层了")
            Exit Sub
        End If
        Dim lockNum As Integer = e.Form.Controls("lockNum").value
        ' Together with the next check, this blocks any index up to lockNum. With lockNum 2, rows
        ' 0, 1 and 2 stay put and row 3 can move to 2, so nothing moves into or within the locked
        ' block.
        If tbN.Current.Index < lockNum Then

            MsgBox("当前列已锁定,无法上移")
            Exit Sub

        End If
        If tbN.Current.Index <= lockNum Then

            MsgBox("上面为锁定列,当前列无法上移")
            Exit Sub

        End If

        With tbN
            .Current.Move(.Position - 1)
        End With
    End Sub


End Module
