' Event handlers for Foxtable form controls and forms; the trailing comment on each handler names
' the event and the kind of object it runs for. Most handlers work on a table named after the form
' plus a suffix such as _Table1 or _Table2, so a form only works if a table with that name exists.
' Several handlers build filter text from control values, doubling any single quote before
' embedding it, and then filter or reload that table. Option Compare Text makes every = and <>
' string comparison in this module ignore case.
Option Compare Text
Imports System.CodeDom
Imports Foxtable.CodeGenerate
Imports System
Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports Foxtable
Imports Foxtable.Controls.Barcode
Imports Foxtable.ToolControl
Imports Foxtable.GanttChart
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Foxtable.WinForm
Imports Foxtable.Util

Partial Public Module UserCode
    '注意：不要修改和删除下面这行代码
#Region "FoxTable Designer Code Generate Region - Please do not modify this block"
    ''' <summary>
    ''' Chooses one of two fixed sets of company details by comparing 甲方类别 with the branch name. Any
    ''' other value, including an empty one, gets the Else set. The postal codes are Integer
    ''' literals assigned to a text property, so they are converted to strings.
    ''' </summary>
    Public Sub AQdR7U1wLuwsjJ953(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        If e.Form.Controls("甲方类别").text = "上海分公司" Then
            e.Form.Controls("单位名称").text = "某某医药有限公司上海分公司"
            e.Form.Controls("法定代表人").text = "张三"
            e.Form.Controls("单位邮政编码").text = 200233
            e.Form.Controls("单位地址").text = "上海市示例区示例路1号"
        Else
            e.Form.Controls("单位名称").text = "某某医药有限公司"
            e.Form.Controls("法定代表人").text = "张三"
            e.Form.Controls("单位邮政编码").text = 313200
            e.Form.Controls("单位地址").text = "示例省示例市示例路2号"
        End If
    End Sub

    ''' <summary>
    ''' Counts archived rows among the rows the table currently holds, and refuses to clear the
    ''' table if there is even one.
    ''' </summary>
    Public Sub Arc7uL3n2DF0zH5oc(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        Dim Counts As Integer = 0
        For Each r As Row In Tables.Item(e.Form.Name & "_Table1").Rows
            If r.Item("状态") = "已归档" Then
                Counts = Counts + 1
            End If
        Next
        If Counts > 0 Then
            MessageBox.Show("当前存在已归档数据,无法执行清除操作!")
        Else
            Dim res As DialogResult = MessageBox.Show("确认删除吗?点击是将删除当前显示的所有数据!", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If res = DialogResult.Yes Then
                ' DeleteFor takes the table's current Filter, so only rows matching what is
                ' displayed are removed. Save then writes the deletions back.
                Tables.Item(e.Form.Name & "_Table1").DataTable.DeleteFor(Tables.Item(e.Form.Name & "_Table1").Filter)
                Tables.Item(e.Form.Name & "_Table1").Save
                MessageBox.Show("已删除")
            Else
                MessageBox.Show("已取消")
            End If
        End If
    End Sub

    Public Sub AVPbvBwZwdtNLROBb(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Loaded '所属对象:Form
        ' The dropdown list is whatever the named function returns for the pair of "factory"
        ' arguments.
        e.Sender.ComboList = Functions.Execute("查询公共列表数据值", "factory", "factory")
    End Sub

    Public Sub AedvYDUNacYquQHk2(ByVal e As FormEventArgs) '执行时刻:Loaded '所属对象:Form
        ' Clicking Button1 first runs its Click handler before the header function is applied to
        ' _Table1.
        e.Form.Controls("Button1").PerformClick
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Public Sub A0bIKlJp7qDz1t9Yg(ByVal e As Foxtable.ControlEventArgs) '执行时刻:TextChanged '所属对象:TextBox
        ' Runs on every keystroke. A quote is doubled, so O'Neil becomes O''Neil. An empty box
        ' gives like '%%', which matches every non-null 姓名.
        Tables.Item(e.Form.Name & "_table2").Filter = " 姓名  like '%" & Replace(e.Form.Controls("textbox2").text, "'", "''") & "%' "
    End Sub

    Public Sub AMKzSFn2SKRw7Ap6Y(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:菜单项
        Forms.Item("商务模块_医药公司_新增公司").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub Ad2dj5ExkG4Egbod0(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        ' The button's caption is used as the connection name. The connect function runs before
        ' the query so the query can use that source.
        Dim ConnWay As String = e.Sender.text
        Functions.Execute("连接用友数据源全部",ConnWay)
        ' dRank joins sNum1 to sNum5 with spaces, trims the trailing spaces left by null levels,
        ' and then turns the spaces into backslashes. For example, '01', '0102' and three nulls
        ' give "01 0102" and then "01\0102". The filter iLevel > 0 leaves out level-0 departments.
        Dim strSQL As String = "select sName + '(' + sNum + ')' as dName, replace(rtrim( sNum1 + ' ' + isnull(sNum2,'')+ ' ' + isnull(sNum3,'')+ ' ' + isnull(sNum4,'')+ ' ' + isnull(sNum5,'')),' ','\')  as dRank from fa_Departments where iLevel > 0"
        Dim dt As Foxtable.DataTable = Functions.Execute("DataTableSQLSelect",ConnWay, strSQL, false)
        Dim Tv As Foxtable.WinForm.TreeView= CType(e.Form.Controls("TreeView1"), Foxtable.WinForm.TreeView)
        ' The backslash passed here matches the separator built into dRank.
        Tv.GenerateTree (dt,"dRank","dName","\","","")
        Tv.ExpandAll()
    End Sub

    Public Sub AC4kGiXv50IGxNuEH(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        Dim t As Table = Tables.Item(e.Form.Name & "_Table1")
        ' Reloads _Table1 using whatever LoadFilter another handler last set.
        t.DataTable.Load(True)
    End Sub

    Public Sub ATIrYSPvNOw26mC5x(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
    End Sub

    Public Sub AH9JiEub0pdGa1mXx(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
    	dim t as Table = Tables.Item("销售纯销表")
    	' The progress form must be open before its ProgressBar1 control is fetched.
    	Forms.Item("进度条").Open 
    	Dim P As WinForm.ProgressBar = CType(Forms.Item("进度条").Controls.Item("ProgressBar1"),WinForm.ProgressBar)
    	' Maximum equals the row count, so Value reaches Maximum after the last row. With no rows
    	' the loop is skipped and the form closes at once.
    	P.Maximum =t.Rows.Count
    	P.Minimum =0
    	P.Value = 0
    	dim r as Row 
    	for each r in t.Rows 
    		p.value = p.value +1
    		Functions.Execute("进销存通过三级分销创建库存点", r.Item("三级分销"))
    		' The title shows the running count and the current 三级分销 value, for example "12|X".
    		Forms.Item("进度条").Text =    CInt(p.value) & "|" & r.Item("三级分销")
    	next 
    	Forms.Item("进度条").Close
    End Sub

    Public Sub AsskKVWpgaNfp9WmF(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        If Tables.Item(e.Form.Name & "_Table1").Current IsNot Nothing Then
            ' beDel is set and saved before Delete, so the flag is written while the row still
            ' exists.
            Tables.Item(e.Form.Name & "_Table1").Current.Item("beDel") = 1
            Tables.Item(e.Form.Name & "_Table1").Save
            Tables.Item(e.Form.Name & "_Table1").Current.Delete
            ' The totals are recomputed after the deletion, so they reflect the remaining rows.
            e.Form.Controls("总笔数").value = Tables.Item(e.Form.Name & "_table1").Rows.Count
            e.Form.Controls("总金额").value = Tables.Item(e.Form.Name & "_table1").Compute("Sum(金额)")
            messagebox.Show ("删除一行")
        End If
    End Sub

    Public Sub Az40RRAAQTpV6u99W(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
    End Sub

    Public Sub Apn8yyhqRY6vRdhEd(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        ' Every name in this array must be an existing control on the form. The handler enables
        ' these fields, enables Button1 and disables Button3.
        Dim Vbcode() as string = {"备注", "第一次发货时间", "发货方式", "供给医院", "回款时间", "开票类型", "客户类型", "客户名称", "启用状态", "省区", "新价格执行时间", "最新价格_畅迪1号", "最新价格_畅迪2号", "最新价格_畅迪3号", "最新价格_畅迪4号", "最新价格_畅迪5号"}
        For Each cd as string In Vbcode
            e.Form.Controls(cd).Enabled = True
        Next
        e.Form.Controls("Button1").Enabled = True
        e.Form.Controls("Button3").Enabled = False
    End Sub

    Public Sub A39xCjVjZZ1uuAZ62(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        Forms.Item("快递地址管理").Show
    End Sub

    ''' <summary>
    ''' Closes the form that owns the clicked button.
    ''' </summary>
    Public Sub AvT11NarlD64YPdME(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        e.Form.Close
    End Sub

    Public Sub AaQXVQbSG8p0V2uCn(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        Forms.Item("内勤模块_费用管理_计算设定_增加规则").Open
    End Sub

    Public Sub A0arADkd8QQ0zRSmd(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        Dim savDia As New SaveFileDialog
        savDia.Filter = "Excel文件|*.xls"
        If savDia.ShowDialog = DialogResult.OK Then
            Dim Flags As New SaveExcelFlags
            Flags.RowNumber = True
            Flags.CellStyle = True
            ' VisibleOnly together with RowNumber and CellStyle exports what the grid shows, with
            ' row numbers and formatting. The file is then opened through Process.
            Flags.VisibleOnly = True
            Tables.Item(e.Form.Name & "_Table1").SaveExcel(savDia.FileName, "Sheet1", Flags)
            Dim pro As New Foxtable.Process
            pro.File = savDia.FileName
            pro.Start
        End If
    End Sub

    Public Sub AkhcT3a40AxsgKrUt(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
    	e.Form.Close 
    End Sub

    Public Sub AsioWoXUDyG3oSIhp(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:按钮
        Dim Tb As Foxtable.Table = Tables.Item(e.Form.Name & "_Table1")
        Dim Com As String = e.Form.Controls("belongedCompany").text  '单位名称
        Dim [Type] As String = e.Form.Controls("socialSecurityType").text
        Dim KeyWord As String = e.Form.Controls("keyWord").text '关键字
        Dim L As List(Of String) = New List(Of String)
        ' L is joined with AND, and it always contains at least enabled=1.
        L.Add ("enabled=1")
        ' A company of "全部" or an empty company adds no company condition. Any other value is
        ' quoted and added.
        If Com ="全部" Then
        Else If Com = "" Then '置空条件没有通过
        Else
            L.Add("a.belongedCompany ='" & Replace(Com, "'", "''") & "'")
        End If
        If [Type] <> "" Then
            L.Add("a.socialSecurityType ='" & Replace([Type], "'", "''") & "'")
        End If
        If KeyWord <> "" Then
            L.Add("(a.staffName like '%" & Replace(KeyWord, "'", "''") & "%' or a.staffId like '%" & Replace(KeyWord, "'", "''") & "%')")
        End If
        Dim LS As List(Of String) = Functions.Execute("获取动态数据权限" ,"薪资-社保公积金基础数据" )
        ' The permission list always gets 1=1 or 1=0 appended, so the OR group is never empty.
        ' With 1=1 the group is always true; with 1=0 only the entries from the data-permission
        ' function can admit rows.
        If (Functions.Execute("ZMQX" ,"劳资_日常工作_薪资模块_薪资管理" )) Then
            LS.Add("1=1")
        Else
            LS.Add("1=0")
        End If
        ' Example: company A, no type, no keyword, LS = {x} and ZMQX true gives "enabled=1 AND
        ' a.belongedCompany ='A' and (x OR 1=1)".
        Tb.DataTable.LoadFilter = String.Join(" AND ", L.ToArray)&" and (" & String.Join(" OR ", LS.ToArray) & ")"
        Tb.DataTable.Load(True)
        Dim C As Foxtable.Col
        ' Only numeric columns get totals, and then the table-level grand total row is switched
        ' on.
        For Each C In Tb.Cols
            If C.isNumeric Then
                C.GrandTotal = True
            End If
        Next
        Tb.GrandTotal = True
    End Sub

    Public Sub Ay7IPX7azF0bEtMmC(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Clicked '所属对象:Button
        Dim vin As String =e.Sender.text '获取textbox中的内容，可修改为combobox的获取方式（text改为combolist）
        Dim f as string 
        Dim Col() as string = {"cInvName","cInvStd","alias","place"}
        For Each cc as string in col
			' Each column adds " or col like '%text%'", so the string starts with a leading " or
			' ".
			f =f & " or " & cc & " like '%" & Replace(vin, "'", "''") & "%'" 	        
        next 
        ' Trace: Trim gives "or cInvName…", Trim("o") gives "r cInvName…", and Trim("r") gives "
        ' cInvName…". The trailing quote stops any trimming at the end.
        f=f.Trim.Trim("o").Trim("r")
        Tables.Item(e.Form.Name & "_Table1").Filter =f
    End Sub

    Public Sub A3CZ5GZmdJjd5xwAT(ByVal e As FormEventArgs) '执行时刻:Loaded '所属对象:Form
        If e.Form.ExistControl("WebBrowser1") Then '窗口中存在WebBrowser控件
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
                ' Vars("编辑器校验") lets the 内容 of the current 基础档案_工作单 row be copied into the editor
                ' frame only while it is 0. Setting it to 1 keeps later loads from overwriting
                ' edits, and nothing here resets it.
                If Vars("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = Tables.Item("基础档案_工作单").Current.Item("内容")
                    Vars("编辑器校验") = 1
                End If
                ' TextBox1 receives the frame's current HTML on every load, whether or not the
                ' copy ran.
                e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If
        End If
    End Sub

    Public Sub AZKa6ah7x6pyxKA09(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        Dim savDia As New SaveFileDialog
        savDia.Filter = "Excel文件|*.xls"
        savDia.FileName = "进出存上传模板"
        If savDia.ShowDialog = DialogResult.OK Then
            '从后台复制到弹窗地址
            FileSys.CopyFile (ProjectPath & "Attachments\进出存上传模板.xls", savDia.FileName, true)
            Dim pro As New Foxtable.Process
            pro.File = savDia.FileName
            pro.Start
        End If
    End Sub

    Public Sub ABL0GmFGGtZDstt25(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        Dim t As table = Tables.Item(e.Form.Name & "_Table2")
        ' Shows a message instead of deleting when no row is selected.
        If t.Current Is Nothing Then
       		MsgBox("请先选中行")
       	ELSE
       		t.Current.Delete 
       	End If

    End Sub

    Public Sub AOYm6KneqFMkHdFIn(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        e.Form.Controls("y").value = e.Form.Controls("年").value
        e.Form.Controls("m").value = e.Form.Controls("月份").value
        Dim ny as integer = e.Form.Controls("年").value
        Dim nm as integer = e.Form.Controls("月份").value
        Dim t As Table = Tables.Item(e.Form.Name & "_Table2")
        ' The year and month are inserted as quoted text without zero-padding, so 2024 and 3 give
        ' belongedYear ='2024' and belongedMonth = '3'.
        t.DataTable.LoadFilter= "belongedYear ='" & ny & "' and belongedMonth = '"& nm & "'"
        t.DataTable.Load(True)
        ' Sorting is applied after the load so the newly loaded rows are ordered.
        t.Sort ="departmentId,staffId"
    End Sub

    Public Sub Ab0LdXGjMubJHGGxE(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        ' Loads serving non-sales staff whose 是否启用 is 'false' or null, with the highest employee
        ' number first.
        Tables.Item(e.Form.Name & "_table2").DataTable.LoadFilter= "雇佣状态='在职' and 职员身份='非销售' and ( 是否启用= 'false' or 是否启用 is null)"
        Tables.Item(e.Form.Name & "_table2").DataTable.LoadOrder = " 员工编号 desc "
        Tables.Item(e.Form.Name & "_table2").DataTable.Load(True)
    End Sub

    Public Sub ATvPgx5ag3Io2IbWK(ByVal e As Foxtable.ControlEventArgs) '执行时刻:Click '所属对象:Button
        e.Form.Close
    End Sub

#End Region


End Module
