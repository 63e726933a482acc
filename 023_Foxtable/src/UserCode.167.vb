' Event handlers for several Foxtable forms, each tied to one form or control event and working
' through the event's form plus the shared OO_00oOO tables, functions and Vars. Each form's grid
' is found by the form name plus "_Table1". Load handlers set defaults and then click the form's
' refresh button so the first load uses them. The mail form's handlers pass state through Vars:
' load copies the caller's values into the form, and after closing they report success back to the
' caller and blank the mail keys. Option Compare Text makes every string "=" here
' case-insensitive.
Option Compare Text
Imports System
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.Mail
Imports System.Web
Imports System.Security.Cryptography
Imports System.Reflection
Imports System.Net.Mail
Imports System.Windows.Forms
Imports System.IO.Path
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Foxtable
Imports Foxtable.Entity
Imports Foxtable.Util
Imports Foxtable.Web
Imports Foxtable.Web.Entity
Imports Foxtable.Web.Service
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Extensions
Imports Foxtable.WinForm.WebBrowser
Imports System.Web.UI.WebControls
Imports Foxtable.Instant
Imports <xmlns:ns="urn:oasis:names:tc:saml:2.0:assertion">

Partial Module UserCode
	Public Sub AfEc5QYSgbmdCfL3V(ByVal e As Foxtable.FormEventArgs) '窗口加载 : 武汉商务销售管理
		' Sets the start to January 1 of the previous year (current year Y gives Y-1), before the
		' refresh click so that the query uses it.
		e.Form.Controls("startDate").value=New Date(year(now())-1, 1, 1)
		e.Form.Controls("刷新").performClick()
		dim tb=Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
		Foxtable.OO_00oOO.Functions.Execute("表头中文化函数", tb.Name)
	End Sub

	Public Sub ApbbHnHU5tkjCp33A(ByVal e As Foxtable.ControlEventArgs) '文本修改 : 高中省份
		' The two placeholder answers are copied into both the province and city fields, so all
		' three carry the same answer.
		if e.Sender.text="无" or e.Sender.text="不知道"
e.Form.Controls("高中省份").text=e.Sender.text
e.Form.Controls("高中城市").text=e.Sender.text
end if
	End Sub

	Public Sub AZgIl1eEiBKwwQyMo(ByVal e As Foxtable.FormEventArgs) '窗口加载 : 德清库存数据
		' Runs before the header function and the refresh click, so the grid loads only after the
		' connection function has run.
		Foxtable.OO_00oOO.Functions.Execute("连接德清工厂数据源")
	Foxtable.OO_00oOO.Functions.Execute("表头中文化函数", e.form.name &"_Table1")


		Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.DataCols("collect_time").SetDateTimeFormat(4) '统一设置日期格式(yyyy-MM-dd)
		e.Form.Controls("刷新").performClick()


		Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已添加", color.lime, Color.Black) '添加单元格样式
	End Sub

	Public Sub AnNiviYxJqx7lYNsI(ByVal e As Foxtable.ControlEventArgs) '工具栏选项单击 : 代办关闭
		e.Form.Close()
	End Sub

	Public Sub AdeoznofH7WSVUumC(ByVal e As Foxtable.ControlEventArgs) '按钮单击 : 新增流向
		Foxtable.OO_00oOO.Forms("商务模块_流向管理新_非医院终端_新增").Show(Int32.MaxValue,Int32.MaxValue)

	End Sub

	Public Sub ASLj6JOYtihJUM12Z(ByVal e As Foxtable.ControlEventArgs) '按钮单击 : 查询未完成数据
		dim tb = Foxtable.OO_00oOO.Tables(e.Form.Name &"_Table1")
			' The filter must be set before Load so that the reload returns only rows whose
			' beSettled is '否'. The sort then puts the newest createTime first.
			tb.DataTable.LoadFilter="beSettled = '否'"
			tb.DataTable.Load(true)
		tb.Sort="createTime desc"
	End Sub

	Public Sub AB3ygUCB0LHpFamlb(ByVal e As Foxtable.ControlEventArgs) '按钮单击 : 新增
		OO_00oOO.Functions.Execute("打开窗口通用方法", "销量模块_销量申报_特殊费用管理", 1)
	End Sub

	Public Sub AsNFLZbt6Q9wzfMeS(ByVal e As Foxtable.ControlEventArgs) '工具栏选项单击 : 退出
		'退出当前窗口
		e.Form.Close()
	End Sub

	Public Sub AYVTYGlrvOqM20eFf(ByVal e As Foxtable.ControlEventArgs) '页面选择改变 : infor
		' Only two pages act: the change-record page fetches its text through a project function
		' keyed by resourceId, and the confirmation page sets a flag control to 1. The
		' related-files page does nothing.
		If e.Sender.SelectedPage.text="变更记录" Then   '显示变更记录
			e.Form.Controls("record").value = Foxtable.OO_00oOO.Functions.Execute("查询记录", e.Form.Controls("resourceId").text)
		ElseIf e.Sender.SelectedPage.text="关联文件"
		ElseIf e.Sender.SelectedPage.text="确认记录" Then
			e.Form.Controls("确认记录变更").value=1
		End If
	End Sub

	Public Sub A5JWNuAeHs6p971Vx(ByVal e As Foxtable.ControlEventArgs) '按钮单击 : 查询
		' The caption joins fixed text with the year, quarter and drug-type values in that order.
		e.Form.Controls("Button1").Text="生成"&e.Form.Controls("y").Value &"年"&e.Form.Controls("quarter").Value & e.Form.Controls("drugType").Value &"市场盘点数据"
	End Sub

	Public Sub ArSqiScl8MKXFyq40(ByVal e As Foxtable.ControlEventArgs) '控件获取焦点 : resoruceType
		' The list is rebuilt on every focus from a project function called with 2024.
		e.Sender.ComboList = Foxtable.OO_00oOO.Functions.Execute("获取下拉有效年", 2024)
	End Sub

	Public Sub AaKmeGLWiFIA3fmZv(ByVal e As Foxtable.ControlEventArgs) '单击 : MenuItem103
		MessageBox.Show("首次导入由管理员导入")
	End Sub

	Public Sub AFzSOUZgiMCvaG9uH(ByVal e As Foxtable.ControlEventArgs) '工具栏选项单击 : 取消修改
		' Reverts the current weekly-plan row and reloads the detail table, so unsaved edits in
		' both are dropped before the form closes.
		OO_00oOO.Tables("销售模块_周计划表").Current.Reject()
		OO_00oOO.Tables("销售模块_周计划明细表").DataTable.Load()
		e.Form.Close()
	End Sub

	Public Sub AE2rSyjGIFedZ4sG3(ByVal e As Foxtable.ControlEventArgs) '文本修改 : 合同类型
		' The two branches are exact opposites: a labor contract enables the contract fields and
		' disables the probation fields, and any other type reverses this.
		If e.Form.Controls("合同类型").text="劳动合同"
			e.Form.Controls("劳动合同签订类别").Enabled=true
		  e.Form.Controls("劳动合同续签次数").Enabled=true
		e.Form.Controls("劳动合同期限类别").Enabled=true
		e.Form.Controls("试用到期日期").Enabled=false
		e.Form.Controls("试用期限").Enabled=false
		e.Form.Controls("合同到期日期").Enabled=true
		e.Form.Controls("合同期限").Enabled=true
		Else
			e.Form.Controls("劳动合同签订类别").Enabled=false
			e.Form.Controls("劳动合同续签次数").Enabled=false
		e.Form.Controls("劳动合同期限类别").Enabled=false
		e.Form.Controls("试用到期日期").Enabled=true
		e.Form.Controls("试用期限").Enabled=true
		e.Form.Controls("合同到期日期").Enabled=false
		e.Form.Controls("合同期限").Enabled=false
	End If
	End Sub

	Public Sub ArXnBf8BCOxqBCGMt(ByVal e As Foxtable.ControlEventArgs) '按钮单击 : 点击修理
		OO_00oOO.Functions.Execute("打开窗口通用方法", "固定资产管理_设备维修记录", 1)
	End Sub

	Public Sub A0BuIidticskOfUrr(ByVal e As Foxtable.ControlEventArgs) '工具栏选项单击 : 上传附件
Dim tb = Foxtable.OO_00oOO.Tables(e.Form.Name &"_Table1")
Dim cur=tb.current
' With no selected row there is no parent id or folder path, so nothing is added.
If cur Is Nothing Then Exit Sub
Dim id as integer=cur("id")

dim dig as new OpenFileDialog
dig.Multiselect=true
dig.InitialDirectory="D:\工作\学术资料更新\2019-琅琊阁文及宣传工具献更新\2019-宣传工具及文献更新\"
' The selected row's path is the folder prefix for every new row, and its id becomes each row's
' parentId.
dim paths as string=cur("path")
dim filename as string
dim FilePath as string
dim path as string
if dig.ShowDialog = DialogResult.OK then
for each file as string in dig.FileNames
' Takes the part after the last backslash, e.g. "C:\a\b.pdf" gives "b.pdf".
filename = file.split("\")(file.Split("\").Length-1) 
' With paths "X", the file "b.pdf" gives path "X\b.pdf" and filePath "/langyagefile/fileSystem"
' followed by "X\b.pdf".
path = paths &"\" & filename
FilePath ="/langyagefile/fileSystem"& path
' Each chosen file gets its own row, saved at once. Only the rows are written; the handler copies
' no files.
Dim nr As Foxtable.DataRow = Tb.DataTable.AddNew(1)
                nr("name") = filename
                nr("path") = path
                nr("filePath") = FilePath
                nr("parentId") = id
                nr("type") = "file"
                nr("createTime") = Now
                nr.Save()
next
end if

End Sub

	Public Sub APbyY9sttjejpGsBx(ByVal e As Foxtable.FormEventArgs) '窗口加载 : 固定资产管理_维修记录确认窗口
		' Reads the id that the opening code placed in the shared numeric variable.
		e.Form.Controls("id").value=OO_00oOO.Vars("窗口传递参数数字")
	End Sub

	Public Sub ATJ674fHo00BnTtnH(ByVal e As Foxtable.ControlEventArgs) '按钮单击 : Button3
		' Each click raises the page value by one.
		e.Form.Controls("page").Value = e.Form.Controls("page").Value + 1
	End Sub

	Public Sub AghbpcdREwI8D4hZI(ByVal e As Foxtable.ControlEventArgs) '文本修改 : 客户类型
		' The province and customer controls and Button4 are always in opposite enabled states.
		If e.Form.Controls("客户类型").text="医药公司"
	  e.Form.Controls("省份").enabled=true
	 e.Form.Controls("客户名称").enabled=true
	 e.Form.Controls("Button4").enabled=false
	   else
    e.Form.Controls("省份").enabled=false
	  e.Form.Controls("客户名称").enabled=false
		e.Form.Controls("Button4").enabled=true
	End If
	End Sub

	Public Sub AeUn2ZqRXPK6BvRZ4(ByVal e As Foxtable.TreeViewEventArgs) '选择改变以后 : TreeView1
		' Only root nodes change the filter. "全部" clears it, and any other text filters by that
		' staff name, with quotes doubled (a'b becomes a''b) so the filter string stays valid.
		Dim level As Int32 = e.Node.Level
        If level=0
			If e.Node.Text="全部"
				Foxtable.OO_00oOO.DataTables("直销系统_办事处管理").LoadFilter=""
				Foxtable.OO_00oOO.DataTables("直销系统_办事处管理").Load(True)
			Else
			Foxtable.OO_00oOO.DataTables("直销系统_办事处管理").LoadFilter=" 负责内勤='"& e.Node.Text.Replace("'", "''") &"' "
				Foxtable.OO_00oOO.DataTables("直销系统_办事处管理").Load(True)
			End If
		End If
	End Sub

	Public Sub AJObX0YWkpiG2vVaP(ByVal e As Foxtable.FormEventArgs) '窗口加载 : 邮件发送
		Dim T As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
		T.Address=OO_00oOO.ProjectPath & "Attachments\editor\examples\Default.html"
        ' Lets pending messages run so the editor page starts loading before the fields are
        ' filled.
        System.Windows.Forms.Application.DoEvents

		e.Form.Controls("发件人").value=OO_00oOO.Vars("发件人")
		e.Form.Controls("收件人").value=OO_00oOO.Vars("收件人")
		e.Form.Controls("抄送").value=OO_00oOO.Vars("抄送人")
		e.Form.Controls("密抄").value=OO_00oOO.Vars("密抄")
		e.Form.Controls("邮件标题").value=OO_00oOO.Vars("邮件标题")
		e.Form.Controls("内容暂存").value=OO_00oOO.Vars("邮件内容") '编辑器双向绑定有点慢，先采用中间文本内容传递，关闭窗口时再赋值到外部
		e.Form.Controls("邮件概述").value=OO_00oOO.Vars("邮件概述")
		e.Form.Controls("附件路径").value=OO_00oOO.Vars("附件路径")

		' The editor check flag starts at 0 on load and is set to 0 again before closing, and the
		' timer ticks every 1000 ms.
		OO_00oOO.Vars("编辑器校验")= 0
		e.Form.TimerEnabled=True  ' 开启定时器
        e.Form.TimerInterval=1000   ' 设置定时时间（毫秒），
	End Sub

	Public Sub AOOcroxUEfjiNO5G4(ByVal e As Foxtable.FormEventArgs) '窗口关闭后 : 邮件发送
		'控制邮件终端发送后，弹窗消失
		If OO_00oOO.Vars("邮件发送传递窗口名") IsNot Nothing And  OO_00oOO.Vars("邮件发送传递窗口名") <> "" AndAlso (OO_00oOO.Forms(OO_00oOO.Vars("邮件发送传递窗口名")).ExistControl("邮件发送结果") And OO_00oOO.Vars("邮件发送结果")="成功") Then
			OO_00oOO.Forms(OO_00oOO.Vars("邮件发送传递窗口名")).Controls("邮件发送结果").text=1
		End If
		' Blanks every value the mail form exchanges, so the next opening starts empty.
		OO_00oOO.Vars("发件人")= ""
		OO_00oOO.Vars("收件人")= ""
		OO_00oOO.Vars("抄送人")= ""
		OO_00oOO.Vars("密抄")= ""
		OO_00oOO.Vars("邮件标题")= ""
		OO_00oOO.Vars("邮件内容")= ""
		OO_00oOO.Vars("邮件概述")= ""
		OO_00oOO.Vars("附件路径")= ""
		OO_00oOO.Vars("邮件发送传递窗口名")= ""
		OO_00oOO.Vars("邮件发送结果")= ""
	End Sub

	Public Sub AL37zZEffZtubjbWi(ByVal e As Foxtable.FormEventArgs) '窗口关闭前 : 邮件发送
	    OO_00oOO.Vars("编辑器校验")=0
	End Sub

End Module
