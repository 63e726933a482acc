' The send handler reads title, sender, recipients, body and flags from the form, stopping with a
' prompt when title, sender ID, recipients or body is empty. An optional attachment is uploaded
' first and described as a JSON item, then the shared send function is called. The outcome goes
' into shared variable 邮件发送结果; the form closes only on success, otherwise the returned msg is
' shown.
Option Compare Text
Imports Newtonsoft.Json.Linq
Imports Foxtable

Partial Public Module UserCode

    '控件 发送 的单击事件
    Sub AiDIAoNncdxOiQgs7(ByVal e As Foxtable.ControlEventArgs)
        Dim pro As String
        pro = "pro"
        Dim token As String
        ' The token is fetched before the checks, so it is requested even when validation stops.
        token = Functions.Execute("获取新琅琊阁token", pro)
        Dim title As String
        title = e.Form.Controls("title").Value
        If title = "" Then
            MessageBox.Show("请填写站内信标题!")
            Exit Sub
        End If
        Dim PID As String
        Dim pName As String
        PID = e.Form.Controls("发件人工号").Value
        pName = e.Form.Controls("发件人姓名").Value
        If PID = "" Then
            MessageBox.Show("请填写发件人工号!")
            Exit Sub
        End If
        Dim tgs As String
        Dim csr As String
        Dim mcs As String
        tgs = e.Form.Controls("收件人工号").Value
        If tgs = "" Then
            MessageBox.Show("请选择收件人!")
            Exit Sub
        End If
        ' CC and BCC may stay empty.
        csr = e.Form.Controls("抄送人工号").Value
        mcs = e.Form.Controls("密抄人工号").Value
        Dim Str As String

        Str = e.Form.Controls("内容暂存").Value

        If Str = "" Then
            MessageBox.Show("请填写信件内容!")
            Exit Sub
        End If
        Dim GZH As Boolean
        GZH = e.Form.Controls("公共账号").Checked
        Dim isEncrypt As Boolean
        isEncrypt = e.Form.Controls("是否加密").Checked
        Dim SaveInSend As Boolean
        SaveInSend = e.Form.Controls("是否在已发送中保留").Checked
        Dim JA As String
        JA = e.Form.Controls("附件路径").Value
        Dim SCswitch As Boolean
        SCswitch = False
        Dim tz As Newtonsoft.Json.Linq.JArray
        tz = New Newtonsoft.Json.Linq.JArray
        ' SCswitch tells the send function whether tz holds an attachment; with no path it stays
        ' False and tz empty.
        If JA <> "" Then
            SCswitch = True
            Dim ja1 As String
            ja1 = Functions.Execute("新琅琊阁上传文件_HttpWebRequest", token, JA, pro)
            Dim uf As New FileInfo(JA)
            ' An empty upload result means failure; otherwise it becomes the attachment uuid.
            If ja1 <> "" Then
                Dim tsfj As New JObject
                tsfj("name") = uf.Name
                tsfj("size") = uf.Length
                tsfj("suffix") = uf.Extension
                tsfj("uuid") = ja1
                tz.Add(tsfj)
            Else
                MessageBox.Show("文件上传失败!")
                Exit Sub
            End If
        End If

        Dim obj As JObject
        obj = Functions.Execute("发送站内信", token, PID, pName, GZH, tgs, title, Str, csr, mcs, isEncrypt, SaveInSend, pro, SCswitch, tz)

        '如果是邮件发过来的就给邮件发送内容赋值
        If Vars.Var("邮件发送传递窗口名") IsNot Nothing And Vars.Var("邮件发送传递窗口名") <> "" Then
            If Forms(Vars.Var("邮件发送传递窗口名")).ExistControl("邮件发送内容") Then
                Forms(Vars.Var("邮件发送传递窗口名")).Controls("邮件发送内容").text = e.Form.Controls("内容暂存").text
            End If
        End If
        If CBool(obj("success")) Then
            Vars.Var("邮件发送结果") = "成功"
        Else
            MessageBox.Show(CStr(obj("msg")))
            Vars.Var("邮件发送结果") = "失败"
            Exit Sub
        End If
        e.Form.Close()

    End Sub
End Module
