' Event handlers for several Foxtable forms. Each one reacts to a form opening, a button click, a
' tree-node click or a search-box change, and reads or changes tables that Foxtable looks up by
' name. The handlers share no state of their own. The search and tree handlers find their grid by
' joining the owning form's name with "_Table1", so they work with any form whose grid is named
' that way. Option Compare Text makes string comparisons in this module ignore case, including the
' Select Case on tree node names.
Option Compare Text

Imports Foxtable

Partial Module UserCode

	''' <summary>
	''' Copies each field of the current row of 销售协调市场管理_Table4 into the form control with the same
	''' name, so the form opens showing that record. There must be a current row when the form
	''' opens, because every line reads from Current. A control and a column must share a name for
	''' the value to land.
	''' </summary>
	Public Sub A9fTnkgMglkUfHo1W(ByVal e As Foxtable.FormEventArgs) '定义事件处理程序:,表单打开后,对象:Form
		e.Form.Controls("录入").text = Tables("销售协调市场管理_Table4").Current("录入")
		e.Form.Controls("日期").text = Tables("销售协调市场管理_Table4").Current("日期")
		e.Form.Controls("简历来源").text = Tables("销售协调市场管理_Table4").Current("简历来源")
		e.Form.Controls("联系电话").text = Tables("销售协调市场管理_Table4").Current("联系电话")
		e.Form.Controls("职位").text = Tables("销售协调市场管理_Table4").Current("职位")
		e.Form.Controls("籍贯").text = Tables("销售协调市场管理_Table4").Current("籍贯")
		e.Form.Controls("姓名").text = Tables("销售协调市场管理_Table4").Current("姓名")
		e.Form.Controls("性别").text = Tables("销售协调市场管理_Table4").Current("性别")
		e.Form.Controls("学校").text = Tables("销售协调市场管理_Table4").Current("学校")
		e.Form.Controls("专业").text = Tables("销售协调市场管理_Table4").Current("专业")
		e.Form.Controls("最高学历").text = Tables("销售协调市场管理_Table4").Current("最高学历")
		e.Form.Controls("QQ").text = Tables("销售协调市场管理_Table4").Current("QQ")
		e.Form.Controls("毕业时间").text = Tables("销售协调市场管理_Table4").Current("毕业时间")
		e.Form.Controls("可分配地点").text = Tables("销售协调市场管理_Table4").Current("可分配地点")
		e.Form.Controls("预计到岗时间").text = Tables("销售协调市场管理_Table4").Current("预计到岗时间")
		e.Form.Controls("招聘地点").text = Tables("销售协调市场管理_Table4").Current("招聘地点")
		e.Form.Controls("安排省份").text = Tables("销售协调市场管理_Table4").Current("安排省份")
		e.Form.Controls("安排城市").text = Tables("销售协调市场管理_Table4").Current("安排城市")
		e.Form.Controls("安排医院").text = Tables("销售协调市场管理_Table4").Current("安排医院")
		e.Form.Controls("安排科室").text = Tables("销售协调市场管理_Table4").Current("安排科室")
		e.Form.Controls("状态").text = Tables("销售协调市场管理_Table4").Current("状态")
		e.Form.Controls("安排情况备注").text = Tables("销售协调市场管理_Table4").Current("安排情况备注")
		e.Form.Controls("四型结果").text = Tables("销售协调市场管理_Table4").Current("四型结果")
		e.Form.Controls("评价").text = Tables("销售协调市场管理_Table4").Current("评价")
		e.Form.Controls("九型结果").text = Tables("销售协调市场管理_Table4").Current("九型结果")
		e.Form.Controls("培训期数").text = Tables("销售协调市场管理_Table4").Current("培训期数")
		e.Form.Controls("动物").text = Tables("销售协调市场管理_Table4").Current("动物")
		e.Form.Controls("三方情况").text = Tables("销售协调市场管理_Table4").Current("三方情况")
		e.Form.Controls("毕业时间").text = Tables("销售协调市场管理_Table4").Current("毕业时间")
		e.Form.Controls("电话沟通记录").text = Tables("销售协调市场管理_Table4").Current("电话沟通记录")
		e.Form.Controls("视频面试记录").text = Tables("销售协调市场管理_Table4").Current("视频面试记录")
		e.Form.Controls("安排跟踪").text = Tables("销售协调市场管理_Table4").Current("安排跟踪")
		e.Form.Controls("提醒日期").text = Tables("销售协调市场管理_Table4").Current("提醒日期")
		e.Form.Controls("沟通日期").text = Tables("销售协调市场管理_Table4").Current("沟通日期")
		e.Form.Controls("面试日期").text = Tables("销售协调市场管理_Table4").Current("面试日期")
		e.Form.Controls("电话沟通人").text = Tables("销售协调市场管理_Table4").Current("电话沟通人")
		e.Form.Controls("视频负责人").text = Tables("销售协调市场管理_Table4").Current("视频负责人")
		e.Form.Controls("拜1").text = Tables("销售协调市场管理_Table4").Current("拜1")
		e.Form.Controls("拜2").text = Tables("销售协调市场管理_Table4").Current("拜2")
		e.Form.Controls("拜3").text = Tables("销售协调市场管理_Table4").Current("拜3")
		e.Form.Controls("拜4").text = Tables("销售协调市场管理_Table4").Current("拜4")
		e.Form.Controls("行为记录1").text = Tables("销售协调市场管理_Table4").Current("行为记录1")
		e.Form.Controls("行为记录2").text = Tables("销售协调市场管理_Table4").Current("行为记录2")
		e.Form.Controls("行为记录3").text = Tables("销售协调市场管理_Table4").Current("行为记录3")
		e.Form.Controls("行为记录4").text = Tables("销售协调市场管理_Table4").Current("行为记录4")
		e.Form.Controls("行为记录5").text = Tables("销售协调市场管理_Table4").Current("行为记录5")
		e.Form.Controls("积极性事例").text = Tables("销售协调市场管理_Table4").Current("积极性事例")
		e.Form.Controls("负因素").text = Tables("销售协调市场管理_Table4").Current("负因素")
		e.Form.Controls("日常信息").text = Tables("销售协调市场管理_Table4").Current("日常信息")
		e.Form.Controls("积极性评价").text = Tables("销售协调市场管理_Table4").Current("积极性评价")
		e.Form.Controls("学术成绩").text = Tables("销售协调市场管理_Table4").Current("学术成绩")
		e.Form.Controls("销售拜访成绩").text = Tables("销售协调市场管理_Table4").Current("销售拜访成绩")
		e.Form.Controls("拜访经理").text = Tables("销售协调市场管理_Table4").Current("拜访经理")

	End Sub

	Public Sub AdmVDovk4k4HQvKPJ(ByVal e As Foxtable.ControlEventArgs) '定义事件处理程序:,按钮单击时,对象:按钮
	End Sub

	Public Sub AjTZ70ZoTy22FIHRo(ByVal e As Foxtable.ControlEventArgs) '定义事件处理程序:,按钮单击时,对象:非销售房租导入
		' Only opens the import form; no data is touched here.
		Forms("薪资模块_非销售房租导入").Show(Integer.MaxValue, Integer.MaxValue)
	End Sub

	Public Sub AqhuUM1Xke3OMoHfr(ByVal e As Foxtable.TreeViewEventArgs) '定义事件处理程序:,树视图节点被单击时,对象:管理者建议_左侧树形菜单
		' Each branch resets LoadFilter and reloads 销售模块_有问必答 from the database. A node name not
		' listed here leaves the last filter and the loaded rows as they were.
		Select Case e.Node.Name
			Case "显示全部问题"
				' _Identify is filled on every stored row, so this filter loads all questions.
				DataTables("销售模块_有问必答").LoadFilter = " _Identify is not null "
				DataTables("销售模块_有问必答").Load(True, Nothing)

			Case "已处理"
				DataTables("销售模块_有问必答").LoadFilter = " 处理状态 ='已处理' "
				DataTables("销售模块_有问必答").Load(True, Nothing)

			Case "待处理"
				DataTables("销售模块_有问必答").LoadFilter = " 处理状态 ='待处理' "
				DataTables("销售模块_有问必答").Load(True, Nothing)

		End Select

		' Runs after any reload and for every node click, so the grid shows the newest questions
		' first.
		Tables(e.Form.Name & "_Table1").Sort = "提问日期 desc"
	End Sub

	Public Sub AgvKBiwiToPnQtrDW(ByVal e As Foxtable.ControlEventArgs) '定义事件处理程序:,内容变更后,对象:搜索框
		Dim keyword As String = e.Sender.text
		' Single quotes are doubled so that a name such as O'Neil stays inside the quoted like
		' pattern and does not end the string early, and wildcard and bracket characters are
		' wrapped in brackets so they match literally.
		keyword = EscapeLikeFilterText(keyword)

		' filterStr starts as Nothing, and concatenation treats Nothing as empty, so the first
		' pass yields " or 员工姓名 like ...".
		Dim filterStr As String
		For Each x As String In New String() {"员工姓名", "员工编号", "公司邮箱"}
			filterStr += " or " & x & " like '%" & keyword & "%'"
		Next
		' Removes the leading " or ". For keyword li the string " or 员工姓名 like '%li%' or 员工编号 like
		' '%li%' or 公司邮箱 like '%li%'" loses the space, then "o", then "r". That leaves " 员工姓名 like
		' '%li%' or ...", whose remaining leading space the filter ignores. The trailing quote
		' stops any trimming at the end.
		filterStr = filterStr.Trim().Trim("o").Trim("r")

		' An empty search box gives like '%%' on each column, which matches every non-null value.
		Tables(e.Form.Name & "_Table1").Filter = filterStr
	End Sub

	Public Sub ASzH0DHgumJbiXIqM(ByVal e As Foxtable.ControlEventArgs) '定义事件处理程序:,按钮单击时,对象:保存按钮
		' Saves only the grid's current row; other edited rows stay unsaved.
		Tables("行政模块_档案管理_编辑文件_table1").Current.Save()
	End Sub

	Public Sub A0Vs4XBmEbIIWW9Kd(ByVal e As Foxtable.FormEventArgs) '定义事件处理程序:,表单打开后,对象:Form
		' ProjectPath is joined directly to the relative part, so it must end with a path
		' separator for the page to be found.
		Dim Path As String = Foxtable.OO_00oOO.ProjectPath & "Attachments/showSaler"
		e.Form.Controls("WebBrowser1").address = Path & ".htm"
	End Sub

	Public Sub ARbqnCFEOQa8AhE94(ByVal e As Foxtable.ControlEventArgs) '定义事件处理程序:,单击时,对象:清空按钮
		' Only clears the search text.
		e.Form.Controls("查询").text = ""
	End Sub

End Module
