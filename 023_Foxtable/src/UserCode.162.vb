' Handlers for form controls and form events. They export a form's table to Excel and open the
' result, copy an Excel template, fill a Word report, check a permission before opening a form,
' filter tables, fill a year list, set a price per row by position, and fill contract dates from a
' chosen start date. Most handlers find their table by adding "_Table1" or "_Table2" to the form
' name, so the table names must follow that pattern. Two form handlers read an id from
' Vars("窗口传递参数数字"), which must be set before the form opens.
Option Compare Text

Imports System
Imports System.Data
Imports System.IO
Imports System.Windows.Forms
Imports System.Net.Mail
Imports System.IO.Compression
Imports Microsoft.office.Interop

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Com.Foxtable.FoxReport

Imports Foxtable
Imports Foxtable.Util
Imports Foxtable.Charting

Imports belrilin.Public.UI
Imports System.Reflection
Imports Newtonsoft.Json.Serialization
Imports System.Web
Imports System.Data.SqlClient
Imports C1.C1Excel
Imports System.Security.Cryptography


Partial Public Module UserCode


Public Sub A1WgAl3cGE7EGsGv0(ByVal e As Foxtable.ControlEventArgs)
    Tables(e.Form.Name & "_table1").DataTable.AllowEdit = True
End Sub


Public Sub AfeLyMYBi8hR3GZvg(ByVal e As Foxtable.ControlEventArgs)
	Dim dlg As New SaveFileDialog
	dlg.Filter = "Excel文件|*.xls"
	' Cancelling the dialog exits before anything is written or opened.
	If dlg.ShowDialog <> DialogResult.OK Then Exit Sub
	Dim flag As New SaveExcelFlags
	flag.RowNumber = True
	flag.CellStyle = True
	flag.VisibleOnly = True
	' The export holds only visible rows and adds row numbers and cell styles, and the saved file
	' is then opened with its associated program.
	Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "员工评估", flag)
	Dim p As New Process
	p.File = dlg.FileName
	p.Start()
End Sub


Public Sub A3vVcqzWv2nISbV2C(ByVal e As Foxtable.ControlEventArgs)
    ' The Then branch is empty, so only a refusal does anything, and the form opens only when
    ' Execute returns True.
    If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_发送调薪通知") Then

    Else
        MsgBox("您没有权限")
        Exit Sub
    End If

    Forms("劳资模块_人员档案_发送调薪通知").Show(Integer.MaxValue, Integer.MaxValue)
End Sub


Public Sub ABfrvT3uXPoVgOdsf(ByVal e As Foxtable.FormEventArgs)
	' The id comes from a variable shared through Vars, so the opening code must set it before
	' this load event runs.
	e.Form.Controls("id").value = Vars("窗口传递参数数字")
End Sub


Public Sub ACumQHGbqXx1iSZ9C(ByVal e As Foxtable.ControlEventArgs)
    Dim path, savepath As String
    path = Foxtable.OO_00oOO.ProjectPath & "Attachments\《销售离职流程表》模板.doc"
    ' The output name uses the employee name from the current row of the staff table, so a row
    ' must be selected.
    savepath = Foxtable.OO_00oOO.ProjectPath & "Reports\销售离职流程表_" & Foxtable.OO_00oOO.Tables("劳资模块_人员档案_员工管理_Table1").Current("员工姓名") & ".doc"
    Dim Report As New WordReport((Foxtable.OO_00oOO.Tables("劳资模块_人员档案_员工管理_Table1")), path, savepath)
    Report.Build()
    Report.Show()
End Sub


Public Sub A3mqIcstVgdoDMocT(ByVal e As Foxtable.ControlEventArgs)
	Forms("市场管理_完善医院编号").Show(Integer.MaxValue, Integer.MaxValue)
End Sub


Public Sub AX77PJzbEUluDpJ7e(ByVal e As Foxtable.ControlEventArgs)
	' Both fields are set to a single space, not to an empty string.
	e.Form.Controls("xtdb").Value = " "
    e.Form.Controls("xtdbStaffId").Value = " "
End Sub


Public Sub AvSrIURPbnNxuHokn(ByVal e As Foxtable.ControlEventArgs)
	Dim date1 As Date = e.Sender.value
    ' ReadOnly is reset first, so moving away from the open-ended renewal unlocks endDate again.
    e.Form.Controls("endDate").ReadOnly = False
	If e.Form.Controls("contractType").value = "劳动合同" Then
        e.Form.Controls("endDate").Enabled = True
		If e.Form.Controls("laborContractType").value = "初签" Then
			' Six months, less one day. A start on day 1 of month M gives a trial end on the last
			' day of month M+5. The second wage date is set only for non-sales staff whose special
			' flag is unchecked, and it lies wage1Month months after the start.
			e.Form.Controls("trialEndDate").value = date1.AddMonths(6).AddDays(-1)
            If e.Form.Controls("personType").text = "非销售" Then
                If e.Form.Controls("planWage2Special").checked Then
                Else
                    e.Form.Controls("planWage2Date").value = date1.AddMonths(e.Form.Controls("wage1Month").value)
                End If
            End If
        End If
        If e.Form.Controls("laborContractType").value = "续签无固定期限" Then
		    e.Form.Controls("endDate").ReadOnly = True
		    e.Form.Controls("endDate").value = Nothing
        Else
            e.Form.Controls("endDate").Value = date1.AddYears(3).AddDays(-1)
        End If

    ElseIf e.Form.Controls("contractType").value = "实习协议" Then
        e.Form.Controls("endDate").Enabled = True
        e.Form.Controls("endDate").ReadOnly = False
        e.Form.Controls("trialEndDate").Enabled = False
        ' An internship ends on 30 June of the start year, or of the next year when the start
        ' falls after 30 June.
        If date1 > New Date(date1.Year, 6, 30) Then
            e.Form.Controls("endDate").value = New Date(date1.Year + 1, 6, 30)
        Else
            e.Form.Controls("endDate").value = New Date(date1.Year, 6, 30)
        End If
    Else
        ' Any other contract type ends on the day before the start's anniversary one year later.
        e.Form.Controls("endDate").value = date1.AddYears(1).AddDays(-1)
    End If
End Sub


Public Sub ARmWIxm90nvomy0W8(ByVal e As Foxtable.ControlEventArgs)
    Dim table As Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
    ' "1=1" is true for every row, so the filter shows all rows.
    table.Filter = "1=1"
End Sub


Public Sub Agpfor9UqpW5Pwejk(ByVal e As Foxtable.ControlEventArgs)
	Dim year As String = e.Form.Controls("年份").text
	' Apostrophes are doubled so the text can't end the quoted filter value early.
	Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").Filter = "年度 = '" & year.Replace("'", "''") & "'"
End Sub


Public Sub A7Sj585wf7tAS176N(ByVal e As Foxtable.ControlEventArgs)
	Dim com As String = ""
	' The list runs down from the current year to 2023, each entry preceded by "|". It stays empty
	' if the current year is before 2023.
	For i = Now.Year To 2023 Step -1
		com = com & "|" & i
	Next
	e.Sender.ComboList = com
End Sub


Public Sub Ag6Gm0sND1N1r6nD3(ByVal e As Foxtable.ControlEventArgs)

End Sub


Public Sub ALdQb6aZmBrJpxZJ5(ByVal e As Foxtable.ControlEventArgs)
	Dim table1 As Table
	table1 = OO_00oOO.Tables(e.Form.Name & "_Table1")

	If table1.Cols.Contains("price") Then

	Else
		' The Integer column is added to the underlying DataTable only when it is missing, so a
		' second run doesn't fail.
		table1.DataTable.DataCols.Add("price", GetType(Integer))
	End If

	Dim row1 As Row
	For Each row1 In table1.Rows
		' "副主任" contains "主任", so it must be tested first. "科室副主任" gives 80, "主任" gives 100, and
		' anything else gives 50.
		If row1("position").contains("副主任") Then
			row1("price") = 80
		ElseIf row1("position").contains("主任") Then
			row1("price") = 100
		Else
			row1("price") = 50
		End If
	Next

End Sub


Public Sub Asdlf1gxdah2DEanJ(ByVal e As Foxtable.FormEventArgs)
	e.Form.Controls("id").value = Vars("窗口传递参数数字")
End Sub


Public Sub A4csr3C3PAG0iuO2f(ByVal e As Foxtable.ControlEventArgs)
    Dim dlg As New SaveFileDialog
    dlg.Filter = "Excel文件|*.xlsx"
    If dlg.ShowDialog <> DialogResult.OK Then Exit Sub
    ' The final True overwrites a file that already exists at the chosen path.
    FileSys.CopyFile(OO_00oOO.ProjectPath & "Attachments\进出存上传模板.xlsx", dlg.FileName, True)
    Dim p As New Process
    p.File = dlg.FileName
    p.Start()
End Sub


Public Sub AJI2OSB3qT7Hi8AX2(ByVal e As Foxtable.ControlEventArgs)
    Dim dlg As New SaveFileDialog
    dlg.Filter = "Excel文件|*.xls"
    If dlg.ShowDialog <> DialogResult.OK Then Exit Sub

    Dim flag As New SaveExcelFlags
    flag.RowNumber = True
    flag.CellStyle = True
    flag.VisibleOnly = True
    Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "11", flag)

    Dim p As New Process

    p.File = dlg.FileName
    p.Start()
End Sub


Public Sub A0VM2LlKSWnTxT8Uh(ByVal e As Foxtable.ControlEventArgs)
    ' Reject drops the unsaved edits to the current row of that table before the form closes.
    Tables("商务模块_终端流向").Current.Reject
    e.Form.Close
End Sub

End Module
