' Event handlers that the host calls for form and control events. Each works on the current form's
' controls and on tables looked up by name, most often the form name plus "_Table1". Several build
' row filters from user input, doubling single quotes before putting text into the filter
' expression. Others export a table to Excel, fill labels from the current row, send a
' notification email, open other forms, or post a JSON request using a token obtained from a named
' function. Shared state lives in the global Vars collection and in one Static timestamp.
Option Compare Text
Option Strict Off
Imports System
Imports System.Data
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Math
Imports Foxtable
Imports Foxtable.Web
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Web

Partial Public Module UserCode

	'------   写事件代码处（代码会自动保存）   ------

	'# Sub 供系统自动调用，请勿删除此行，否则自动生成事件代码时会产生重复项
    Sub AGLYLZZ46GcVrS8r9(ByVal e As Foxtable.ControlEventArgs)  '人员档案-导出EXCEL
        ' The user picks the target path; nothing is written if the dialog is cancelled.
        Dim dialog As New SaveFileDialog
        dialog.Filter = "Excel文件|*.xls"

        If dialog.ShowDialog() = DialogResult.OK Then
            ' The flags ask for row numbers, the grid's cell styles and only the rows visible
            ' under the current filter, so the export matches what the user sees.
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dialog.FileName, "人员档案", flags) '将表中数据保存到excel文件
            ' Starting a process on the saved path opens the file in whatever program the system
            ' associates with .xls.
            Dim p As New Foxtable.Process
            p.File = dialog.FileName
            p.Start()
        End If
    End Sub
    Sub AqR6pqDpn1HhZCan9(ByVal e As Foxtable.ControlEventArgs)  '仓库管理-库存管理-库存-查询单价

        ' Static keeps the time of the previous click across calls; it starts at Date.MinValue, so
        ' the first click always passes the check.
        Static last As Date
        Dim sp As TimeSpan = DateTime.Now - last
        ' The timestamp is updated before the check, so a skipped click also restarts the window:
        ' clicks at 0, 600 and 1500 ms open the form only once, because the gaps are 600 and 900
        ' ms.
        last = DateTime.Now

        If sp.TotalMilliseconds < 1000 Then Return ' 1秒内不执行

        Forms("仓库管理_库存管理_查询所有库存").Show()
    End Sub
    Sub ALPMke8bFiEOVcBV7(ByVal e As Foxtable.ControlEventArgs)  '专员新件开通- OA,钉钉，网址-邮箱发送
        ' The flag is cleared both before sending and again just before the form closes.
        Vars("编辑器校验") = 0
        ' The recipient address comes from the current row of the table, not from the form.
        Dim email As String = Tables("协作系统开通_Table1").Current("公司邮箱")

        Dim smtpserver As New System.Net.Mail.SmtpClient(companyMailHost)
        Dim newMail As New System.Net.Mail.MailMessage("notify@company.example", email)

        newMail.From = New System.Net.Mail.MailAddress("notify@company.example", "系统开通通知")
        ' The subject and the HTML body are taken from the form's text boxes as typed.
        newMail.Subject = e.Form.Controls("邮件标题").text

        newMail.CC.Add("notify@company.example")
        newMail.IsBodyHtml = True
        newMail.Body = e.Form.Controls("TextBox1").text


        smtpserver.UseDefaultCredentials = False
        smtpserver.Credentials = New System.Net.NetworkCredential("mailer@company.example", companyMailerPassword)  '邮箱密码

        ' Finally releases the message and the client whether or not Send succeeds; if Send
        ' throws, the success message and the form close below are skipped.
        Try
            smtpserver.Send(newMail)
        Finally
            newMail.Dispose()
            smtpserver.Dispose()
        End Try


        MessageBox.Show("协作系统开通通知发送成功!")

        Vars("编辑器校验") = 0
        e.Form.Close()
    End Sub
    Sub AqVKzxAs36fWUkHDJ(ByVal e As Foxtable.ControlEventArgs)  '数据库-新增钉钉申请

        ' Entering edit mode switches on the save, text box and cancel controls and switches off
        ' the mode button, so the mode cannot be entered twice.
        e.Form.Controls("按钮保存审核").Enabled = True
        e.Form.Controls("TextBox10").Enabled = True
        e.Form.Controls("按钮取消").Enabled = True


        e.Form.Controls("按钮审核模式").Enabled = False


    End Sub
    Sub AJPg9UBoRJhdIZKn8(ByVal e As Foxtable.FormEventArgs)  '人员档案-载入
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub
    Sub AwWAk19q81dgVdjmF(ByVal e As Foxtable.FormEventArgs)  '钉钉请假通过

    End Sub
    Sub AXo1HbXGvUkxP0Aov(ByVal e As Foxtable.ControlEventArgs)  '销售模块-招聘-人员档案
        ' A non-empty name filters to rows whose name contains the text; "1=1" is always true, so
        ' an empty box shows all rows.
        If e.Sender.Text <> "" Then
            Tables(e.Form.Name & "_Table1").Filter = "员工姓名 like '%" & Replace(e.Sender.Text, "'", "''") & "%'"
        Else
            Tables(e.Form.Name & "_Table1").Filter = "1=1 "
        End If
    End Sub
    Sub AjwclgrGZgfaY2jUS(ByVal e As Foxtable.ControlEventArgs)  '销量表-月销量总金额-显示提示

        e.Sender.ShowToolTip("此处填写上月销量总金额,单位万!不清楚销量的,可填估计值或0")
    End Sub
    Sub AU7dDDtL5cLX7WOYm(ByVal e As Foxtable.ControlEventArgs)  '销量表-月销量总金额-隐藏提示

        e.Sender.HideToolTip()
    End Sub

    Sub AOwWtu9ZeyOPNmiKI(ByVal e As Foxtable.ControlEventArgs)  '基础工具快递管理-批量-新增
    
        Tables("编辑快递单_Table1").AddNew
        
    End Sub
    Sub AgpLpi8a6zCez7ZHH(ByVal e As Foxtable.FormEventArgs)  '基础工具快递管理-载入
    
        ' Both labels are blanked first, so text from a previous row does not remain when there is
        ' no current row or the address is short.
        e.Form.Controls("Label11").text = ""
        e.Form.Controls("Label02").text = ""
        
        If Tables("基础工具快递管理_Table1").Current Is Nothing Then Return
        
        Dim adress As String = Tables("基础工具快递管理_Table1").Current("收件地址")
        
        ' Addresses longer than 25 characters are split across two labels: a 30-character address
        ' puts characters 1 to 25 in Label11 and the last 5 in Label02.
        If adress.Length > 25 Then
        
            e.Form.Controls("Label11").text = adress.Substring(0, 25)
            e.Form.Controls("Label02").text = adress.Substring(25, adress.Length-25)
        
        Else
        
            e.Form.Controls("Label11").text = adress
            
        End If
        
        ' The remaining sender and recipient fields are copied one to one from the current row
        ' into the controls of the same name.
        e.Form.Controls("寄件人").text = Tables("基础工具快递管理_Table1").Current("寄件人")
        e.Form.Controls("寄件单位").text = Tables("基础工具快递管理_Table1").Current("寄件单位")
        e.Form.Controls("寄件省").text = Tables("基础工具快递管理_Table1").Current("寄件省")
        e.Form.Controls("寄件市").text = Tables("基础工具快递管理_Table1").Current("寄件市")
        e.Form.Controls("寄件区").text = Tables("基础工具快递管理_Table1").Current("寄件区")
        e.Form.Controls("寄件地址").text = Tables("基础工具快递管理_Table1").Current("寄件地址")
        e.Form.Controls("寄件人联系电话").text = Tables("基础工具快递管理_Table1").Current("寄件人联系电话")
        e.Form.Controls("收件人").text = Tables("基础工具快递管理_Table1").Current("收件人")
        e.Form.Controls("收件单位").text = Tables("基础工具快递管理_Table1").Current("收件单位")
        e.Form.Controls("收件省").text = Tables("基础工具快递管理_Table1").Current("收件省")
        e.Form.Controls("收件市").text = Tables("基础工具快递管理_Table1").Current("收件市")
        e.Form.Controls("收件区").text = Tables("基础工具快递管理_Table1").Current("收件区")
        e.Form.Controls("收件人联系电话").text = Tables("基础工具快递管理_Table1").Current("收件人联系电话")
        
    End Sub
    Sub AIILLi4dahxlHOtL9(ByVal e As Foxtable.ControlEventArgs)  '高级终端流向-修改-省

        ' The drop-down is rebuilt from the province column each time the event fires, so it
        ' reflects values added since the form opened.
        e.Sender.ComboList = Tables(e.Form.Name & "_Table1").DataTable.GetComboListString("province")
    End Sub
    Sub AIioiUelvcVK3x43w(ByVal e As Foxtable.ControlEventArgs)  '商务模块-流向管理-终端流向-查询

        ' filter starts as Nothing, which VB compares as equal to "", so the test filter > "" is
        ' false until a first condition has been added, and " And " is placed only between
        ' conditions. Year and month go in unquoted as numbers; the text fields use contains
        ' matching and status uses exact matching.
        Dim filter As String
        If e.Form.Controls("年").value IsNot Nothing Then
            filter = " 年 = " & e.Form.Controls("年").value & " "
        End If
        If e.Form.Controls("月").value IsNot Nothing Then
            If filter > "" Then filter = filter & " And "
            filter = filter & " 月 = " & e.Form.Controls("月").value & " "
        End If
        If e.Form.Controls("省市").value IsNot Nothing Then
            If filter > "" Then filter = filter & " And "
            filter = filter & " 省市 like '%" & Replace(e.Form.Controls("省市").value, "'", "''") & "%'"
        End If
        If e.Form.Controls("配送商业公司").value IsNot Nothing Then
            If filter > "" Then filter = filter & " And "
            filter = filter & " 配送商业公司 like '%" & Replace(e.Form.Controls("配送商业公司").value, "'", "''") & "%'"
        End If
        If e.Form.Controls("二级分销").value IsNot Nothing Then
            If filter > "" Then filter = filter & " And "
            filter = filter & " 二级分销 like '%" & Replace(e.Form.Controls("二级分销").value, "'", "''") & "%'"
        End If
        If e.Form.Controls("三级分销").value IsNot Nothing Then
            If filter > "" Then filter = filter & " And "
            filter = filter & " 三级分销 like '%" & Replace(e.Form.Controls("三级分销").value, "'", "''") & "%'"
        End If
        If e.Form.Controls("终端医院").value IsNot Nothing Then
            If filter > "" Then filter = filter & " And "
            filter = filter & " 终端医院 like '%" & Replace(e.Form.Controls("终端医院").value, "'", "''") & "%'"
        End If
        If e.Form.Controls("状态").value IsNot Nothing Then
            If filter > "" Then filter = filter & " And "
            filter = filter & " 状态 = '" & Replace(e.Form.Controls("状态").value, "'", "''") & "'"
        End If
        Tables("商务模块_流向管理_终端流向_Table1").Filter = filter
    End Sub
    Sub AInRo0GPeVWoTlOcb(ByVal e As Foxtable.ControlEventArgs)  '销售模块_工作台_招投标_我的招投标查询

        ' Rows whose hospital name contains the text box value are shown; an empty box gives '%%',
        ' which matches any non-null name.
        Tables(e.Form.Name & "_Table1").Filter = "  医院名称  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'      "
    End Sub
    Sub Aj9IZ9bRtEhYWMXRK(ByVal e As Foxtable.ControlEventArgs)  '销售模块-工作台-提交有问必答


        Forms("销售模块_工作台_提交有问必答").Open()
    End Sub
    Sub A37XX7kaiJVj81exb(ByVal e As Foxtable.ControlEventArgs)  '重置组织架构-新琅琊阁

        '获取token
        Dim tokenStr As String = Functions.Execute("获取新琅琊阁token")
        Output.Show(tokenStr)

        ' The token function is expected to return JSON holding access_token and token_type; the
        ' two are joined with a space to form the Authorization header.
        Dim jm As JObject = JObject.Parse(tokenStr)
        Dim accessToken As String = jm("access_token")
        Dim tokenType As String = jm("token_type")
        Output.Show(accessToken)

        '下面代码有效
        Dim data As New JObject()
        data("groupId") = 1
        data("name") = "测试部门10"
        data("parentId") = 1

        Dim request As Object = Net.HttpWebRequest.Create("http://10.1.101.208:8080/organization/department/1/create")
        request.headers.add("Authorization", tokenType & " " & accessToken)
        request.Method = "POST"
        request.Timeout = 5000
        request.ContentType = "application/json"

        ' ContentLength must be the byte count, not the character count: the name "测试部门10" is 4
        ' Chinese characters of 3 UTF-8 bytes each plus 2 digits, which makes 14 bytes.
        Dim byteArray As Byte() = Text.Encoding.GetEncoding("utf-8").GetBytes(data.ToString())

        request.ContentLength = byteArray.Length
        ' Turning off Expect100Continue sends the body at once instead of first waiting for the
        ' server's 100-continue reply.
        request.ServicePoint.Expect100Continue = False

        Dim reqstream As Object = request.GetRequestStream()
        reqstream.Write(byteArray, 0, byteArray.Length)
        reqstream.Close()
        reqstream.Dispose()

        ' GetResponse throws on an error status or after the 5000 ms timeout, so the message box
        ' appears only for a successful reply.
        Dim response As Object = request.GetResponse()

        Dim resstream As System.IO.Stream = response.GetResponseStream()



        Dim reader As New System.IO.StreamReader(resstream)

        Dim responseStr As String = reader.ReadToEnd
        response.Close()

        resstream.Close()
        reader.Close()

        MsgBox(responseStr)
    End Sub
    Sub ATIkieoyTWrKLvSVB(ByVal e As Foxtable.ControlEventArgs)  '取消-入职表

        e.Form.Close()
    End Sub
    Sub A9msBRDuDyRFtDtPK(ByVal e As Foxtable.ControlEventArgs)  '重置组织架构

        '设置全局变量
        Vars("刷新组织架构") = 1

    End Sub
    Sub ALvPU8wZQ3mANtrIm(ByVal e As Foxtable.ControlEventArgs)  '商务新增-基础工具-快递管理

        ' The named function's result is used as a yes/no permission check for the given key;
        ' without permission only a message is shown.
        If Functions.Execute("ZMQX", "常用工具_基础档案_快递管理_商务新增") Then
            Forms("基础工具快递新增商务收件人").Open()
        Else
            MessageBox.Show("您没有新增的权限,如需要请联系管理员开通!")
        End If

    End Sub
End Module
