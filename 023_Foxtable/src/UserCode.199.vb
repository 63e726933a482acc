' Event handlers for Foxtable forms, each acting on controls or tables named from the calling
' form. Several build filter strings from typed text, doubling single quotes so an apostrophe
' cannot end the literal early. Others export a grid to Excel, validate a candidate entry before
' handing it to a named function, and toggle or lock controls. The handlers share no state and
' depend only on the event arguments.
Option Compare Text
Imports Foxtable
Imports Foxtable.Web
Imports Foxtable.Print
Imports Foxtable.Event
Imports System.Web.HttpUtility
Imports Newtonsoft

Partial Public Module UserCode
    Public Sub AUtzxVn84cg76Xz78(ByVal e As Foxtable.ControlEventArgs)
        ' Shows only rows with normal status and offline settlement whose real name contains the
        ' typed text, narrowing the grid live as the user types.
        Tables(e.Form.Name & "_Table2").Filter = "status='正常' and settleType='线下结算' and realname like '%" & e.Sender.Text.Replace("'", "''") & "%' "
    End Sub
    Public Sub AyGLTIkjSYbvsm1j4(ByVal e As Foxtable.ControlEventArgs)
        ' LoadFilter must be set before Load so that only active sales staff with no department
        ' code are fetched into the table.
        DataTables("基础档案_员工").LoadFilter = "雇佣状态 ='在职'  and 部门代码 is null and 职员身份='销售' "
        DataTables("基础档案_员工").Load()
    End Sub
    Public Sub AWRmQi3WsmLprgPTF(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = DialogResult.OK Then '弹出保存窗体
            Dim sef As New SaveExcelFlags
            sef.RowNumber = True
            sef.CellStyle = True
            sef.VisibleOnly = True
            ' Only visible rows are written, with row numbers and cell styles, and the saved file
            ' is then opened.
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", sef)
            '打开导出的文件
            Dim proc As New Foxtable.Process
            proc.File = dlg.FileName
            proc.Start()
        End If
    End Sub
    Public Sub ArpNf24PFjZqVBS35(ByVal e As Foxtable.ControlEventArgs)
        '获取姓名
        Dim sName As String = e.Form.Controls("姓名").text
        Dim Phone As String = e.Form.Controls("联系电话").text
        Dim posName As String = e.Form.Controls("职位").text
        Dim _Identify As String = e.Form.Controls("_Identify").value
        ' Stops unless the named function classes the position as sales; the empty branch means
        ' "continue".
        If Functions.Execute("简历库判断销售非销售", posName) = "销售" Then
        Else
            MsgBox("仅支持销售")
            Exit Sub
        End If
        Dim UserEmail As String = e.Form.Controls("个人邮箱").text.trim
        ' An address without "@" is rejected before any record is created.
        If UserEmail.Contains("@") Then
        Else
            MsgBox("个人邮箱错误,请重新填写")
            Exit Sub
        End If
        If Functions.Execute("添加到预上岗考试列表中", _Identify, sName, Phone, UserEmail) Then
            MsgBox("创建成功")
        End If
    End Sub
    Public Sub AcFeVUR5ZlG2RU6MI(ByVal e As Foxtable.ControlEventArgs)
        Dim wd As String = e.Sender.text
        Dim strFilter As String
        Dim fields As String()
        Dim fieldName As String
        fields = New String() {"sAssetName", "sFirstDutyName", "sAssetNum", "sDeviceNum", "sStyle", "sStyleRemarks", "sProductNum", "newDeviceNum"}
        For Each fieldName In fields
            ' Each pass prefixes " or ", so for two fields and "ab" the string starts " or
            ' sAssetName Like '%ab%' or sAssetName... ".
            strFilter = strFilter & " or " & fieldName & " Like '%" & wd.Replace("'", "''") & "%'"
        Next
        ' Trimming removes the leading joiner, leaving the filter to begin at the first field
        ' test.
        strFilter = strFilter.Trim().Trim("or").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = strFilter
    End Sub
    Public Sub AFkcRPK7lhblsYVRc(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.text = e.Sender.text.trim
    End Sub
    Public Sub AMkXNXeOIzvH3jFRf(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        Dim tb As Table = Foxtable.Tables(e.Form.Name & "_Table1")
        tb.DataTable.DataCols("time").SetDateTimeFormat(DateTimeFormatEnum.年月日时分)
        tb.Sort = "id desc"
    End Sub
    Public Sub AtPzFHQoMLgZxgOov(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.Forms("G劳资模块_特殊销售再离职流程表_文件列表").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Public Sub AoXEfkNa9J6RRH1SX(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.enabled = False
        ' Locks the storage name and enables button8 once this button has been used.
        e.Form.Controls("storageName").ReadOnly = Foxtable.BooleanEnum.Yes
        e.Form.Controls("button8").enabled = True
    End Sub
    Public Sub Aq314znSlvBkAJJZn(ByVal e As Foxtable.ControlEventArgs)
        ' For Shanghai, the bank-card fields are cleared or disabled.
        If e.Form.Controls("省份").text = "上海" Then
            e.Form.Controls("中国建设银行").text = ""
            e.Form.Controls("建行卡号").enabled = False
            e.Form.Controls("建行_开户行").enabled = False
            e.Form.Controls("建行_卡号").enabled = False
            e.Form.Controls("建行办理类型").enabled = False
        End If
    End Sub
    Public Sub AgYQ9CCxhT8TjZeOY(ByVal e As Foxtable.ControlEventArgs)
        Dim typeValue As String = e.Form.Controls("type").Value
        ' Checking the box sets the type to new requirement; unchecking it checks the BUG box
        ' instead.
        If e.Sender.Checked = True Then
                e.Form.Controls("type").Value = "新需求"
        Else
            e.Form.Controls("BUG").Checked = True
        End If
    End Sub
End Module
