Option Compare Text

Imports Foxtable
Imports Foxtable.Win32
Imports Foxtable.WinForm
Imports System.IO.Packaging
Imports Microsoft.Office.Core
Imports Newtonsoft.Json
Imports System.Web
Imports Foxtable.Event

Partial Public Module UserCode

    '####分段代码开始,用于定义模块####

    Public Sub AErQ6Zsku3PNbn2tq(e As ControlEventArgs)
        ' Doubling single quotes keeps typed text a literal, so O'Neil becomes O''Neil. Empty text
        ' gives '%%', which matches every row that is not null.
        Tables(e.Form.Name & "_Table1").Filter = "  工号  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  or 姓名  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  or 部门  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'    "
    End Sub

    Public Sub AnoKC4o98LKj4nGxE(e As ControlEventArgs)
        ' Each option writes an expiry date back into the same control. For example, "5年" gives
        ' today's date five years on. "永久" clears the value, and any other item leaves it
        ' unchanged.
        Select Case e.Form.Controls("保存有效期").SelectedItem
            Case "5年"
                e.Form.Controls("保存有效期").Value = Date.Today.AddYears(5)
            Case "15年"
                e.Form.Controls("保存有效期").Value = Date.Today.AddYears(15)
            Case "永久"
                e.Form.Controls("保存有效期").Value = Nothing
        End Select
    End Sub

    Public Sub AszfYDHnN0Eioa0y8(e As FormEventArgs)
        Dim table1, table2 As Table
        ' The passed text must have the form "year|month". With no "|" in it, index 1 does not
        ' exist and the next line fails.
        e.Form.Controls("saleYear").value = Vars("窗口传递参数文本").split("|")(0)
        e.Form.Controls("saleMonth").value = Vars("窗口传递参数文本").split("|")(1)
        Functions.Execute("表头中文化函数", Tables(e.Form.Name & "_Table1").Name)
        table2 = Tables(e.Form.Name & "_Table2")
        ' Clearing both grids here means the form opens with no rows.
        table2.DataTable.DataRows.Clear(True)
        table1 = Tables(e.Form.Name & "_Table1")
        table1.DataTable.DataRows.Clear(True)
    End Sub

    Public Sub AbN6zRajt06xJgT0O(e As ControlEventArgs)
        Dim ctl As WinForm.Control = e.Sender
        If TypeOf ctl Is WinForm.Button Then
            ' Static keeps the last click time across calls, shared by every button routed to this
            ' handler. The first call measures from Date.MinValue, so its interval is very large.
            Static lastClickTime As Date = Nothing
            Dim interval As TimeSpan = Date.Now - lastClickTime
            lastClickTime = Date.Now
            If interval.TotalMilliseconds < 1000 Then
            End If
        End If
    End Sub

    Public Sub A1nEyA9xCf4lzjQi6(e As ControlEventArgs)
        Dim names() As String
        Dim i As Integer
        names = New String() {"cVenRegCode", "cVenAddress", "cVenType", "cVenState", "remark"}
        For i = 0 To names.Length - 1
            ' The same ReadOnly setting is applied to every control named in the array.
            e.Form.Controls(names(i)).ReadOnly = CType(2, BooleanEnum)
        Next
        ' Disabling the clicked button and enabling button11 turns the pair into a toggle.
        e.Sender.enabled = False
        e.Form.Controls("button11").enabled = True
    End Sub

    Public Sub AnfZwDX9eOOLvzChF(e As ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub Akj81qKvpjybkJlID(e As ControlEventArgs)
        ' The region table is loaded only the first time it is needed.
        If Not DataTables.Contains("基础档案_行政区域") Then
            DataTables.Load("基础档案_行政区域")
        End If
        Dim city As String
        Dim province As String = e.Form.Controls("Province1").Value
        city = e.Form.Controls("City1").Value
        ' The county list is limited to rows that match both the chosen province and the chosen
        ' city.
        e.Sender.ComboList = DataTables("基础档案_行政区域").GetComboListString("县", "省 = '" & province & "' and 市 = '" & city & "'", "")
    End Sub

    Public Sub ACd95q3jJ1K2B3JUz(e As ControlEventArgs)
        Tables(e.Form.Name & "_Table2").Filter = "员工编号 like '%" & Replace(e.Sender.Text, "'", "''") & "%' or 员工姓名 like '%" & Replace(e.Sender.Text, "'", "''") & "%'"
    End Sub

    Public Sub AzRXeLa7vZ0palVMb(e As ControlEventArgs)
        Tables(e.Form.Name & "_Table1").SetColVisibleWidth(e.Sender.Value)
    End Sub

    Public Sub AKtuExUqPE0mgUA1i(e As ControlEventArgs)
        Dim lst As WinForm.ListBox = e.Form.Controls("协调下属列表")
        ' The selected entry is removed before the name list is rebuilt, so it drops out of the
        ' generated text.
        lst.Items.Remove(lst.SelectedValue)
        lst = e.Form.Controls("协调下属列表")
        Dim opType As String, nameList As String = Nothing
        Dim i As Integer
        For i = 0 To lst.Items.Count - 1
            ' Each name gets a leading "|", so items A and B give "|A|B". An empty list leaves
            ' Nothing.
            nameList = nameList & "|" & lst.Items(i)
        Next
        opType = e.Form.Controls("操作类型").text
        ' Clearing and then restoring the text forces a text change on the operation-type control
        ' while leaving its final value the same.
        e.Form.Controls("操作类型").text = ""
        e.Form.Controls("操作类型").text = opType
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[上级编号]", e.Form.Controls("上级编号").value)
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[下属姓名列表]", nameList)
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[生效日期]", Format(e.Form.Controls("生效日期").value, "yyyy年MM月dd日"))
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[职务]", e.Form.Controls("职务").value)
        ' When there is no superior name, the fixed text "营销中心" fills that placeholder.
        If e.Form.Controls("上级姓名").value = "" Then
            e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[上级姓名]", "营销中心")
        Else
            e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[上级姓名]", e.Form.Controls("上级姓名").value)
        End If
        ' The finished template is copied to TextBox1, and the editor flag in Vars is reset to 0.
        e.Form.Controls("TextBox1").text = e.Form.Controls("基础模板").text
        Vars("编辑器校验") = 0
    End Sub

    Public Sub AbS8md47jaxOQMXv9(e As ControlEventArgs)
        ' The company number comes from Vars, and only matching rows are loaded.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "companyId = " & Vars("窗口传递参数数字")
        Tables(e.Form.Name & "_Table2").DataTable.Load(True, Nothing)
    End Sub

    Public Sub Ac5sCrGfNsh6reP0Y(e As ControlEventArgs)
        Forms("流向_人工流向").Open(Integer.MaxValue, Integer.MaxValue)
        Forms("流向_人工流向").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AZ91lgDCCNNIla25O(e As ControlEventArgs)
        Tables(e.Form.Name & "_Table1").Filter = "status='待复核'"
    End Sub

    Public Sub AnYZ65yOV9opvsMGw(e As ControlEventArgs)
        ' Clicking 筛选 here runs that button's own click handler.
        e.Form.Controls("筛选").performClick()
    End Sub

    Public Sub AII8IdvCNNhwFgfIh(e As ControlEventArgs)
        Dim searchText As String = Replace(e.Sender.text, "'", "''")
        Dim filter As String = Nothing
        Dim cols() As String
        Dim col As String
        cols = New String() {"cCusName", "counterName"}
        For Each col In cols
            ' For "ab", this builds " or cCusName like '%ab%' or counterName like '%ab%'". The
            ' trims then strip the spaces and the leading "o" and "r". The trailing quote stops
            ' any trim at the other end.
            filter = filter & " or " & col & " like '%" & searchText & "%'"
        Next
        filter = filter.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub A460TpDS0eys148Ob(e As ControlEventArgs)
        ' An empty load filter reloads every row of this fixed table.
        Tables("内勤模块_办事处管理_Table1").DataTable.LoadFilter = ""
        Tables("内勤模块_办事处管理_Table1").DataTable.Load(True, Nothing)
    End Sub

    Public Sub ARu17xSLj0O5yrf8J(e As ControlEventArgs)
        Dim endDate As Date
        Dim startDate As Date = e.Form.Controls("dDateStart").value
        endDate = e.Form.Controls("dDateEnd").value
        ' An unset date picker yields Date.MinValue, which is treated as missing.
        If startDate = Date.MinValue Or endDate = Date.MinValue Then
            MsgBox("请选择起止日期")
        Else
            Dim captions(), cols() As String
            Dim t As Table = Tables(e.Form.Name & "_Table1")
            Dim i As Integer
            cols = New String() {"cCode", "cEnterTime", "cVenName", "cInvCode", "cInvName", "cInvUnit", "cInvStd", "cInvNum", "cInvCompany"}
            captions = New String() {"入库单号", "入库时间", "供应商名称", "存货编码", "存货名称", "单位", "规格", "实收", "所属公司"}
            ' Captions pair with columns by index, so the two arrays must stay the same length and
            ' order.
            For i = 0 To cols.Length - 1
                t.Cols(cols(i)).Caption = captions(i)
            Next
            t.DataTable.BuildHeader()
            ' Adding a day and using < includes the whole end day. For example, a 1st to 3rd range
            ' loads rows with times >= 1st and < 4th.
            t.DataTable.LoadFilter = "cEnterTime >='" & startDate.Date & "' and cEnterTime < '" & endDate.Date.AddDays(1) & "'"
            t.DataTable.Load(True, Nothing)
            ' Rows are sorted with the newest entries first.
            t.Sort = "cEnterTime desc"
        End If
    End Sub

End Module
