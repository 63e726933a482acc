' Event handlers for form controls. One handler rebuilds a form table from the first sheet of a
' chosen Excel file, and another exports that table to Excel and opens the file. Other handlers
' write or move the current row only when a permission call returns True, sort a table when a form
' opens, ignore rapid repeat button clicks, and fill province and city columns from the typed
' text. Option Compare Text makes the string tests below, such as "无" and empty checks, ignore
' case.
Option Compare Text
Imports System.Web
Imports System.IO
Imports System.Data.OleDb
Imports System.Net.WebRequestMethods
Imports Microsoft.VisualBasic.DateAndTime
Imports Foxtable
Imports Foxtable.Controls.Calendar
Imports Foxtable.Util
Imports Foxtable.Plugin
Imports Foxtable.Reporting
Imports Foxtable.Report
Imports belrilin.Public.SendMessage
Imports belrilin.Public.FoxDataSen
Imports C1.C1Report
Partial Public Module UserCode


	''' <summary>
	''' FoxProcessTag="xls"
	''' </summary>
	Public Sub AqVdgvRPkjthe27r9(ByVal e As Foxtable.ControlEventArgs)
		'AqVdgvRPkjthe27r9
		'
		'in 按钮(按钮)Click 
		'
		'FoxVariableNames="e,c,dt,col,ss,ss2,book,tb,idx,i,row2,col2,endrow"
		'FoxIgnoreRows="5,6,54,55,56,57,58,59,60"
		'FoxProcessTable="Table1"
		
		Dim tb As Table
		Dim i As Integer
		Dim lg As OpenFileDialog
		Dim wjm As String
		Dim ji As Integer
		 
		' Rows are deleted first, and then every column, so the table ends up with only the
		' columns found in the Excel header.
		tb = Tables(e.Form.Name & "_Table1")
		
		'删除所有行
		tb.DataTable.DeleteFor("")
		
' Names are copied to a list first because deleting columns while iterating tb.Cols would change
' the collection being walked.
Dim zdm As List(Of String) = New List(Of String)
Dim col As Col

For Each col In tb.Cols
	zdm.Add(col.Name) 
Next
'循环执行
For Each b As String  In zdm
	tb.DataTable.DataCols.Delete(b)
	
Next
		
		
		lg = New OpenFileDialog
		lg.Filter="Excel文件|*.xls;*.xlsx"  '设置文件类型
		If lg.ShowDialog()=DialogResult.OK Then	'弹出文件选择对话框，并判断是否选择了文件
			wjm = lg.FileName	'获取文件名
		Else
			Exit Sub	'用户未选择文件，退出
		End If
		
		
		'定义表头到最大行数
		ji = 20000
		
		Dim book As Foxtable.XLS.Book = New Foxtable.XLS.Book(wjm)
		'遍历工作表 

			Dim idx = 0
			
			' Only the first sheet, index 0, is read.
			Dim sheet = book.Sheets(idx) 

				'第一步 ：创建列
				'（1）遍历表头 名字	sheet["行","列"].text
				Dim dic As Dictionary(Of Integer,String) = New Dictionary(Of Integer,string)()												
				Dim headrows = 50 	'表头查询次数
				Dim  row =0 
				Dim endrow as Integer	'表头行数
				' Despite its name, row steps across the columns of sheet row 0, checking at most
				' 51 header cells and stopping at the first blank one. dic maps each column index
				' to its header text, and each header becomes a String column of length 100.
				For row = 0 To headrows
					'列名
					Dim ss = sheet(0, row).Text.Trim()
					'退出循环 防止继续插入列数 
					If ss = ""
						endrow = row 
						Exit For
					End If
					
					'（2）创建表头
					dic.Add(row,ss)
					tb.DataTable.DataCols.Add(ss,GetType(String) ,100)
				Next
				
  				'第二步：添加数据
				'取sheet 真正的行数
				Dim row2 As Integer
				' This scans column 0 from row 1 down to the first empty cell, which marks the end
				' of the data. For example, if rows 1 to 3 are filled and row 4 is blank, row2 is
				' 4. If no blank cell is found, the loop leaves row2 at ji + 1, which is 20001.
				For row2 = 1 To ji
				If sheet(row2, 0).Text = ""
					Exit For
				End If

			    Next        
			    
			    '添加多行数据
			   If row2 > 1 Then 
			   		' Adds all row2 - 1 rows in one call. Because the table was emptied, these new
			   		' rows are table rows 0 to n - 1.
			   		tb.AddNew(row2-1)
			  End If 
			   
			  '遍历excel的行  从1开始 
			  For i=1 To row2 -1		
			  ' Excel row i maps to table row i - 1, since Excel row 0 holds the headers.
			  Dim ss2 as Row =  tb.Rows(i-1)
			'遍历产品表头
				for Each col2 As Integer In dic.Keys 
					' Each cell is written to the column named by its header, using the header's
					' sheet column index.
					ss2(dic(col2)) = sheet(i, col2).Text
				Next 
			Next

		
	End Sub
	''' <summary>
	''' FoxProcessTag="export"
	''' </summary>
	Public Sub Acr9Lv0jsVPwwWrOA(ByVal e As Foxtable.ControlEventArgs)
		'Acr9Lv0jsVPwwWrOA
		'
		'in 按钮(按钮)Click 
		'
		'FoxVariableNames="e,qx"
		'FoxProcessTable="Table4"
		
		Dim qx as Boolean
		
		' The node note is written only when the call returns True.
		qx = Functions.Execute("ZMQX", New Object(){"【劳资_日常工作_特殊销售再离职流程表_商务部权限】"})
		if qx = True Then
			' The control's text goes into the current row of this fixed table, and the row is
			' saved at once.
			Tables("G劳资模块_特殊销售再离职流程表_Table2").Current("节点7说明") = e.Form.Controls("节点7说明").text
			Tables("G劳资模块_特殊销售再离职流程表_Table2").Current.save
		
		Else
			Messagebox.show("当前的操作人不是你,无权操作!")
			Exit Sub
		End If

	End Sub
	''' <summary>
	''' FoxProcessTag="xls"
	''' </summary>
	Public Sub A1gUHl4vMfcLmCUMg(ByVal e As Foxtable.ControlEventArgs)
		'A1gUHl4vMfcLmCUMg
		'
		'in 按钮(按钮)Click 
		'
		'FoxProcessTable="Table1"
		
		Dim sfd As SaveFileDialog
		sfd = New SaveFileDialog
		sfd.Filter = "Excel文件|*.xls"
		If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub
		'设置保存参数
		Dim sef As SaveExcelFlags
		sef = New SaveExcelFlags
		' The export includes row numbers and cell styles, and only visible rows and columns.
		sef.RowNumber = true
		sef.CellStyle = true
		sef.VisibleOnly = true
		'保存
		Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName,"Sheet1",sef)
		'打开此文件，方便查看
		Dim prc As Foxtable.Process
		prc = New Foxtable.Process
		prc.File = sfd.FileName
		' Starts the saved file, so the user can view it straight away.
		prc.Start()

	End Sub
	''' <summary>
	''' FoxProcessTag="syncsort"
	''' </summary>
	Public Sub AmX7pEeLhJYdM3JXU(ByVal e As Foxtable.FormEventArgs)
		'AmX7pEeLhJYdM3JXU
		'
		'in 窗体实体的Open 
		'
		
		Tables(e.Form.Name & "_Table5").Sort = "操作日期 desc"
	End Sub
	''' <summary>
	''' FoxProcessTag="doubleclickctrl"
	''' </summary>
	Public Sub ABliIXwUNL2HtS6Cf(ByVal e As Foxtable.ControlEventArgs)
		'ABliIXwUNL2HtS6Cf
		'
		'in 按钮(按钮)Click 
		'
		'FoxGroupTag="DoubleClick"
		'FoxVariableNames="e,ctrl,datNow"
		'FoxHasStaticLocals="true"
		'FoxIsSharedEventHandler="true"
		
		Dim ctrl As Foxtable.WinForm.Control = e.Sender
		' Static keeps the last click time across calls. It starts at DateTime's default, so the
		' first click always passes.
		Static dtLast As DateTime
		If TypeOf ctrl Is Foxtable.WinForm.Button Then
			Dim ts As TimeSpan = DateTime.Now - dtLast
			' The time is updated on every button click, including ones that are rejected, so
			' clicks kept under a second apart keep exiting.
			dtLast = DateTime.Now
			If ts.TotalMilliseconds < 1000 Then
				Exit Sub
			End If
		End If

	End Sub
	''' <summary>
	''' FoxProcessTag="close"
	''' </summary>
	Public Sub ASuyYgMwkuPo0VNya(ByVal e As Foxtable.ControlEventArgs)
		'ASuyYgMwkuPo0VNya
		'
		'in 按钮(按钮)Click 
		
		e.Form.Close()

	End Sub
	''' <summary>
	''' FoxProcessTag="open"
	''' </summary>
	Public Sub A84qi1iDVkBns89S2(ByVal e As Foxtable.ControlEventArgs)
		'A84qi1iDVkBns89S2
		'
		'in 按钮(按钮)Click 
		'
		'FoxCopyFormControl="G项目模块2_项目单位与企业单位选择"
		
	End Sub
	''' <summary>
	''' FoxProcessTag="setcontrolvalue"
	''' </summary>
	Public Sub AUd9AZwpCCDczSCXu(ByVal e As Foxtable.ControlEventArgs)
		'AUd9AZwpCCDczSCXu
		'
		'in 初中省份(省份选择框)ValueChanged 
		'
		If  e.Sender.text = "无" OR e.Sender.text = "不知道" Then
			
			' For the answers "无" or "不知道", both the province and city columns take that same
			' text.
			Tables("V招聘模块_招聘人才库_Table1").Current("初中省份") = e.Sender.text
			Tables("V招聘模块_招聘人才库_Table1").Current("初中城市") = e.Sender.text
			
		End If

	End Sub
	''' <summary>
	''' FoxProcessTag="delete"
	''' </summary>
	Public Sub AJsrVCqMAsfTcspnK(ByVal e As Foxtable.ControlEventArgs)
		'AJsrVCqMAsfTcspnK
		'
		'in 移入闲置区(按钮)Click 
		'
		'GUID="{8089d9ef-8d25-4892-8d78-ec432bb07d02}"
		'FoxVariableNames="e,qxYz,tbCurrent,tb,xzqMc,syxMc,bsmcMc,xzq,syx,bsmc,dictDm,dictFgs,dictXM,sum,model,listSheet,dictSum,list,listTerm,listOR,fgsList,dictList,dict,dictXV,listNames,listQqsj,dict1,dict2,dict3,list1RowS,list2RowS,fgs"
		'FoxProcessTable="Table1"
		
		Dim tb As Table
		Dim qxYz As Boolean
		qxYz = Functions.Execute("ZMQX", New Object(){"【销售协调_人员_办事处_编辑】"})
		If qxYz = False Then
		   MsgBox("你没有权限") 
		   Exit Sub 
		End If
		 
		tb = Tables(e.Form.Name & "_Table1")
		'检查选中行
		Dim tbCurrent As Row 
		' A current row is required, because the move edits that row.
		tbCurrent = tb.Current	
		If tbCurrent Is Nothing Then 
			MsgBox("请选中行")
			Exit Sub 
		End If
		
		Dim result As System.Windows.Forms.DialogResult 
		 
		result = System.Windows.Forms.MessageBox.Show("是否移入闲置区?","提示",MessageBoxButtons.OKCancel) 
		If result = System.Windows.Forms.DialogResult.OK Then
			'转移到闲置区
			tb.current("officeId") = 0 
			tb.current.save 
			tb.DataTable.Load
		Else
			Exit Sub 
		End If
		
	End Sub
	''' <summary>
	''' FoxProcessTag="setcontrolvalue"
	''' </summary>
	Public Sub AWvh4Io8nB7gEXe2L(ByVal e As Foxtable.ControlEventArgs)
		'AWvh4Io8nB7gEXe2L
		'
		'in 安排地点(文本框)TextChanged 
		'
		
		If e.Sender.text.length = 2 Then
			Messagebox.Show("成功安排地点")
			Tables("招聘培训_简历库").Current("安排省份") = ""
			Tables("招聘培训_简历库").Current("安排城市") = ""
		elseif  e.Sender.text.length = 4 Then	 
			Messagebox.Show("成功安排地点")
			
			' For 4-character text, the whole text is looked up as the province and the city is
			' cleared. Length 2 clears both columns, and lengths other than 2, 4, 6 or 8 change
			' nothing.
			Tables("招聘培训_简历库").Current("安排省份") = RegionName(e.Sender.text.Substring(0,4))
			Tables("招聘培训_简历库").Current("安排城市") = ""

		elseif e.Sender.text.length = 6 Then
			Messagebox.Show("成功安排地点")
			Tables("招聘培训_简历库").Current("安排省份") = RegionName(e.Sender.text.Substring(0,4))
			Tables("招聘培训_简历库").Current("安排城市") = RegionName(e.Sender.text.Substring(0,6))

		ElseIf e.Sender.text.length = 8 Then
			Messagebox.Show("成功安排地点")
			' For 8-character text, only the first six characters are used, so the last two do not
			' affect either column.
			Tables("招聘培训_简历库").Current("安排省份") = RegionName(e.Sender.text.Substring(0,4))
			Tables("招聘培训_简历库").Current("安排城市") = RegionName(e.Sender.text.Substring(0,6))
		End If

	End Sub
End Module
