' Event handlers for Foxtable forms, wired to buttons, text boxes and form loads, that reach each
' form's grid through the form name plus "_Table1". Several actions first call the ZMQX function
' with an item path and continue only when it returns true; otherwise they show a no-permission
' message. Data moves between forms through the global Vars dictionary. A handler stores a row id
' or a pipe-separated text, opens the next form, and that form's load handler reads the values
' back and sometimes clears them. Other handlers build like-filters from typed text, export the
' visible grid to Excel, or recompute totals as fields are edited.
Option Compare Text
Option Strict Off
Imports System
Imports System.Data
Imports System.Math
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.IO
Imports Foxtable
Imports Foxtable.Font
Imports Newtonsoft.Json
Imports belrilin.Public
Imports C1.C1Excel
Imports AesForJwm
Imports belrilin.Form.UserCode
Namespace belrilin.Form
Partial Public Module UserCode

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AupKcuKYQnJCN4hVI(ByVal e As Foxtable.ControlEventArgs)
        ' Deleting requires ZMQX to return true for the delete item. The row is deleted and saved
        ' together, so the removal reaches the back end at once rather than waiting for a later
        ' table save.
        If Foxtable.Functions.Execute("ZMQX", New Object() {"常用工具_基础档案_快递管理_商务删除"}) Then
            If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
                MessageBox.Show("当前没有数据,无法删除!")
            Else
                Dim r As Foxtable.Row = Tables(e.Form.Name & "_Table1").Current
                r.Delete()
                r.Save()
            End If
        Else
            MessageBox.Show("您没有删除的权限,如需要请联系管理员开通!")
        End If
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AYL7yEMVD1ivA2elI(ByVal e As Foxtable.ControlEventArgs)

        Dim company As String = e.Form.Controls("salesCompany").Value
        ' If a sole-proprietor link is already chosen, the user is asked to confirm a change.
        ' Answering No keeps the current choice and skips opening the picker.
        If company<> "" Then
            Dim result = MessageBox.Show ("已选择了关联的个体工商户，是否需要变更？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) 
            If result = DialogResult.Yes Then 
    	
            Else
                Exit Sub
            End If


        End If


        ' The picker form opens both when the field was empty and when the user confirmed a
        ' change.
        Forms("销售模块_授权卡关联个体工商户选择").Show(Integer.MaxValue,Integer.MaxValue)


    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AwqeGnWyZba8uktU5(ByVal e As Foxtable.ControlEventArgs)
        Dim keys As String = e.Sender.text
        Dim exp As String
        Dim s() As String = {"companyName", "companyShortName"}
        For Each col As String In s
            ' Each listed column adds " or col like '%keys%'". Single quotes in the typed text are
            ' doubled so an apostrophe stays inside the literal.
            exp = exp & " or " & col & " like '%" & Replace(keys, "'", "''") & "%'"
        Next
        ' This strips the leading "or". For keys abc the string starts " or companyName like ...".
        ' Trim removes the space, then Trim("o") and Trim("r") remove the two letters, while the
        ' trailing %' is untouched. Empty text yields like '%%' on every column, which matches any
        ' non-null value.
        exp = exp.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = exp
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub A1vjqBCMJ58q4lFp1(ByVal e As Foxtable.ControlEventArgs)
        ' Only users for whom ZMQX approves the salary management item may continue.
        If Not Foxtable.Functions.Execute("ZMQX", New Object() {"劳资_日常工作_薪资模块_薪资管理"}) Then
            '没权限
            MsgBox("你没有权限")
            Exit Sub
        End If
        '有权限

        Dim table1 As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        If table1.Current Is Nothing Then
            MsgBox("先选中要处理的行")
            Exit Sub
        End If

        Dim row As Foxtable.Row = table1.Current '选中行

        ' Only rows whose statusSS is still 待处理 can be processed; any other status stops here.
        If row("statusSS") = "待处理" Then
        Else
            MsgBox("当前的数据已处理")
            Exit Sub
        End If

        ' The row id reaches the social-security form through the shared numeric Vars entry. It is
        ' set before Show so that form can read it while loading.
        Foxtable.Vars("窗口传递参数数字") = row("id")
        Foxtable.Forms("薪资模块_社保处理").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AUwBRXubqKQ6GIpDK(ByVal e As Foxtable.ControlEventArgs)

        ' The typed value is trimmed back into the control first, so surrounding spaces neither
        ' fail the check nor get stored.
        e.Sender.value=e.Sender.value.trim
        Dim 审批金额 As String=e.Sender.value 
        ' The value is accepted in three ways: 0 (unknown number), a ticked foreign-number box, or
        ' a true result from the validation function for this text.
        If 审批金额="0" Then
            Exit Sub
        End If

        If e.Form.Controls("isForeignMobile").checked  Then
            Exit Sub
        End If

        
        If Functions.Execute("手机号码合规性校验",New Object(){审批金额}) Then
            Exit Sub
        End If

        Msgbox("合规手机号码为11位数字,如为外国电话则勾选国外电话,如未知则填0")
        ' Any other value shows the 11-digit rule and sets e.Cancel, which cancels the event so
        ' the entry is not accepted.
        e.Cancel=True
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AjPQz74lsWs9rLTRG(ByVal e As Foxtable.ControlEventArgs)
        ' Filters the grid to customers whose name contains the TextBox1 text, with quotes doubled
        ' as in the other filters.
        Tables(e.Form.Name & "_Table1").Filter=" 客户名称 Like '%"&Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' "
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub Azvkb6BzJL9VJSXnn(ByVal e As Foxtable.ControlEventArgs)
        ' Tells the generic staff lookup which form called it and how to map its result. The pipe
        ' lists pair by position: 员工姓名 goes to outStaffName and 员工编号 to outStaffId.
        Foxtable.Vars("通用模块_传递窗口名称")=e.Form.Name
        Foxtable.Vars("通用模块_传递数据来源字段")="员工姓名|员工编号"
        Foxtable.Vars("通用模块_传递控件接收字段")="outStaffName|outStaffId"
        Foxtable.Forms("通用模块_人员信息_快速查询").Show(Integer.MaxValue,Integer.MaxValue)
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AGnLXNvZ0IbXlSO81(ByVal e As Foxtable.ControlEventArgs)
        Dim s As New SaveFileDialog
        s.Filter = "Excel文件|*.xls"
        ' The yyyyMMddHHmmss suffix gives a different default file name for each second.
        s.FileName = "销量数据表-" & Format(Now, "yyyyMMddHHmmss")
        If s.ShowDialog = DialogResult.OK Then
            Dim sf As New SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True
            ' The export includes row numbers and cell styles and only what is visible, so the
            ' grid's current filter shapes the file.
            sf.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(s.FileName, "Sheet1", sf)

            ' Opens the saved file with its associated program once the export finishes.
            Dim p As New Process
            p.File = s.FileName
            p.Start()
        End If

    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AKXryck1tlCrj5D23(ByVal e As Foxtable.ControlEventArgs)
        Dim sender As Foxtable.WinForm.Control = e.Sender

        If TypeOf sender Is Foxtable.WinForm.Button Then
            ' Static keeps c across calls of this handler, so t measures the time since the
            ' previous button event. On the first call c is DateTime.MinValue, so t is very large.
            Static c As DateTime '静态变量，用于记录上次执行的时间
            Dim t As TimeSpan = Date.Now - c '计算两次执行的时间间隔
            c = Date.Now '记录最后一次执行的时间
            '如果间隔小于1秒
            If t.TotalMilliseconds < 1000 Then

            End If
        End If


    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AcsBLlL5HDzeAS4k1(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Foxtable.Table = Tables("基础档案_权限管理_table1")

        ' FindRow searches the permission table for a row whose name or company e-mail contains
        ' the typed text, and the result becomes the grid position.
        Dim n As Integer = Tables("基础档案_权限管理_table1").FindRow(" 员工姓名  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' or  公司邮箱  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  ")
        t.Position = n
        ' The current row is painted red and list mode is switched on, so the found row stands
        ' out.
        Tables("基础档案_权限管理_table1").DataTable.SysStyles("CurrentRow").BackColor = Color.Red
        Tables("基础档案_权限管理_table1").ListMode = True
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AlufieNsW3A0K4tRh(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX", New Object() {"劳资_日常工作_薪资模块_薪资管理"}) Then
            ' The data-source connection function runs, and the overall process form opens, only
            ' after the permission check passes.
            Functions.Execute("连接精武门最高数据源",New Object(){})
            Forms("薪资模块_总流程管理").Show(Integer.MaxValue, Integer.MaxValue)

            
        Else
            MsgBox("你没有权限")
        End If
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub A9nvvHJK4zVnKzorh(ByVal e As Foxtable.FormEventArgs)
        ' An empty text parameter closes the form at once, because its controls cannot be filled.
        If Vars("窗口传递参数文本") = "" Then
            MessageBox.Show("参数不足！")
            e.Form.Close
            Exit Sub
        End If
        ' The text is expected as operation|value. For example, 新增|A001 puts 新增 into operate and
        ' A001 into no, while any other operation, such as 修改|15, puts 15 into id.
        Dim arr() As String = Vars("窗口传递参数文本").split("|")
        If arr.length <2 Then
            MessageBox.Show("参数不足！")
            Exit Sub
        End If
        e.Form.Controls("operate").Value = arr(0)

        If arr(0) = "新增" Then
            e.Form.Controls("no").Value = arr(1)
        Else
            e.Form.Controls("id").Value = arr(1)
            
        End If

        ' The numeric Vars entry picks the radio button: 0 checks r1, any other value checks r2.
        If Vars("窗口传递参数数字") = 0 Then
            e.Form.Controls("r1").Checked = True
        Else
            e.Form.Controls("r2").Checked = True
        End If

    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AI5HVTc9PuMwoNpaW(ByVal e As Foxtable.ControlEventArgs)
        For Each row As Foxtable.Row In Tables(e.Form.Name & "_Table1").Rows

            ' Removes surrounding spaces from every order number in the grid's rows. Only the
            ' values change here; no save is issued.
            row("订单号")=row("订单号").trim
        
        Next
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub Ajb6ml2uBWWa9GW8z(ByVal e As Foxtable.ControlEventArgs)
        ' Filters the weekly plan grid to representative names containing the sender text. This
        ' table name is fixed rather than built from the form name.
        Tables("销售模块_周计划管理_Table1").Filter=" 代表姓名 like '%"&Replace(e.Sender.text, "'", "''") & "%' "
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub Ag3A40JMzQjLtSBVg(ByVal e As Foxtable.ControlEventArgs)
        Dim t As String=e.Form.Controls("信息账号参数").text

        Dim s1 As String=e.Sender.text.trim
        Dim t1 As String=e.Form.Controls("电脑账号参数").text

        Dim t2 As String

        If s1<> "" Then
            
            t2=t.Replace("*电脑账号*",t1.Replace("*电脑用户名*",s1))

        Else
            t2=t.Replace("*电脑账号*","")
            
        End If
        t2=t2.Replace("*公司邮箱*",e.Form.Controls("email").text)
        e.Form.Controls("信息账号").text=t2
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub A48tOwXrzTs67PToU(ByVal e As Foxtable.ControlEventArgs)
        ' Delegates to the shared window opener, passing the interview form name and 1 as its
        ' second argument.
        Foxtable.Functions.Execute("打开窗口通用方法", New Object() {"招聘模块_面试管理", 1})
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AB9gh1IfqN03ad1Bg(ByVal e As Foxtable.ControlEventArgs)
        ' The total is the sum of eight expense controls. It is recomputed on every event, so it
        ' follows each edit.
        e.Form.Controls("合计").value=e.Form.Controls("上月扣款").value+
        e.Form.Controls("差旅费").value+
        e.Form.Controls("电话费").value+
        e.Form.Controls("培训费用").value+
        e.Form.Controls("市内交通").value+
        e.Form.Controls("其他").value+
        e.Form.Controls("维护费_办事处房租").value+
        e.Form.Controls("维护费_办事处其他费用").value+
        e.Form.Controls("维护费_市场维护费").value

        Dim 市场维护费 As Object = e.Form.Controls("维护费_市场维护费").value
        ' A missing or zero market maintenance fee clears 百分比 instead of dividing by zero.
        ' Otherwise non-card spending is divided by the fee and formatted to two decimals; for
        ' example, 150 over 600 gives 0.25.
        If 市场维护费 Is Nothing OrElse 市场维护费 = 0 Then
            e.Form.Controls("百分比").value = Nothing
        Else
            e.Form.Controls("百分比").value=Format(e.Form.Controls("非凭卡消费金额").value/e.Form.Controls("维护费_市场维护费").value,"0.00")
        End If
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AHaxbz0TToURrLjYk(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX", New Object() {"销售协调_市场_市场安排总览_行编辑"}) Then
            If Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
            ' Marks the current row's 人员类别 as 橙红 and saves that row immediately. With no current
            ' row, nothing happens.
            Tables(e.Form.Name & "_Table1").Current("人员类别")="橙红"
            Tables(e.Form.Name & "_Table1").Current.Save 
        Else 
            MessageBox.Show("您好,您没有权限")
        End If

    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AdSE5himcFemUSGp6(ByVal e As Foxtable.FormEventArgs)
        ' Clears the shared new-employee evaluation ID so a stale value is not read on a later
        ' opening.
        Vars("新员工考评工号") = ""
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AilMZdqidHuQ8toL8(ByVal e As Foxtable.ControlEventArgs)
        Dim s As New SaveFileDialog
        s.Filter = "Excel文件|*.xls"
        If s.ShowDialog = DialogResult.OK Then
            Dim sf As New SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True
            sf.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(s.FileName, "Sheet1", sf)

            Dim p As New Process
            p.File = s.FileName
            p.Start()
        End If

    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AT2b7zSCW3l1ITvXG(ByVal e As Foxtable.FormEventArgs)
        ' Turns on grand totals for the five 纯销 columns and shows the totals row of this
        ' explicitly named table.
        Tables("内勤模块_进出存管理_纯销明细_Table1").Cols("纯销1号").GrandTotal=True
        Tables("内勤模块_进出存管理_纯销明细_Table1").Cols("纯销2号").GrandTotal=True
        Tables("内勤模块_进出存管理_纯销明细_Table1").Cols("纯销3号").GrandTotal=True
        Tables("内勤模块_进出存管理_纯销明细_Table1").Cols("纯销4号").GrandTotal=True
        Tables("内勤模块_进出存管理_纯销明细_Table1").Cols("纯销5号").GrandTotal=True
        Tables("内勤模块_进出存管理_纯销明细_Table1").GrandTotal=True
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AvJ7PS7j889vVXi9B(ByVal e As Foxtable.ControlEventArgs)
        ' Passes the chosen year and month to the monthly update function.
        Functions.Execute("按月更新销量申报汇总医易网df值", New Object(){e.Form.Controls("saleYear").Value, e.Form.Controls("saleMonth").Value})
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub Al7FIpMrK61nGeAzT(ByVal e As Foxtable.ControlEventArgs)
        ' Reuses the 筛选 button's click handler, so this event filters exactly as that button does.
        e.Form.Controls("筛选").performClick
        
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub ALgyUimAcwTonzCbV(ByVal e As Foxtable.ControlEventArgs)
        Dim keys As String = e.Sender.text
        Dim exp As String
        ' The same or-joined like filter as the company search, applied across nine inventory,
        ' order and vendor columns.
        Dim s() As String = {"cInvCode", "cInvName", "cInvStd", "PUVS_code", "PO_code", "PO_cVenCode","RD_code","PU_maker","PO_cVenName"}
        For Each col As String In s
            exp = exp & " or " & col & " like '%" & Replace(keys, "'", "''") & "%'"
        Next
        exp = exp.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = exp
    End Sub


#End Region

#Region " 自动代码生成,请不要改动代码及顺序 ======V231000====== TJZUD7y9Wky+M1iq1yuG3UQfEeC4GhTPYxBY7VB6EqIAY9LRJxlqkuvPKUq4L8Of"


    Public Sub AgHhS3SjeV0SduCF0(ByVal e As Foxtable.FormEventArgs)
        ' Takes the staff id handed over in the shared text entry and clears the entry at once, so
        ' later openings do not reuse it.
        Dim staffId As String= Vars("窗口传递参数文本")
        Vars("窗口传递参数文本") = ""
        ' Loads only that staff member's rows from the data source, with quotes in the id doubled,
        ' then sorts them so the newest modifyTime comes first.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter="staffId ='"&Replace(staffId, "'", "''")&"'"
        Tables(e.Form.Name & "_table1").DataTable.Load(True)
        Tables(e.Form.Name & "_table1").Sort="modifyTime desc"
    End Sub


#End Region


End Module
End Namespace
