' Event handlers for Foxtable forms, grouped in one module: button clicks and form-load handlers
' that read form controls, build load filters for tables named after the form plus "_Table1" or
' "_Table2", and call named user functions through Functions.Execute. Some handlers share state
' through Vars entries such as "窗口传递参数文本" (read when a form loads) and "简历添加状态" (set while a merge
' runs). Other handlers send an authenticated JSON POST, merge Access files into a data table, or
' drive a progress form. One load handler depends on order: it fills the year and month controls
' before it clicks button1.
Option Compare Text
Imports Foxtable
Imports System.Text
Imports System.IO
Imports System.Web
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports C1.C1Excel
Imports System.Net
Imports C1.C1Zip
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports AesForJwm
Imports Microsoft.Office.Interop.Excel
Imports Foxtable.Extensions
Imports System.Security.Cryptography
Partial Public Module UserCode

    Sub AJzA5OD8cFKOf51DX(ByVal e As Foxtable.ControlEventArgs)
        '非加密请求
        Dim tokenStr As String = Functions.Execute("获取新琅琊阁token")
        Output.Show(tokenStr)
        ' The named function must return JSON text with "access_token" and "token_type" fields,
        ' otherwise Parse throws or the header below is built from empty values.
        Dim jsonObject As JObject = JObject.Parse(tokenStr)
        Dim tokenValue As String = jsonObject("access_token")
        Dim token_type As String = jsonObject("token_type")
        Output.Show(tokenValue)
        Dim userHttp As String = "http://203.0.113.61:8080/organization/department/1/create"  '添加部门
        '初始化输入参数
        Dim json As JObject = New JObject()
        json("groupId") = 1
        json("name") = "测试部门11"
        json("parentId") = 1
        Dim httpRequest As Object = System.Net.WebRequest.Create(userHttp)'创建请求
        ' The header joins type and token with a space, so token_type "Bearer" and token "abc"
        ' give "Bearer abc".
        httpRequest.headers.add("Authorization", token_type + " " + tokenValue)'设置Token
        httpRequest.Method = "POST"        '默认为Get
        httpRequest.Timeout = 5000        '设置请求超时,单位毫秒
        httpRequest.ContentType = "application/json"      '设置请求类型为JSON
        ' ContentLength must be the byte count, not the character count: "测试部门11" is 6 characters
        ' but 14 UTF-8 bytes (four 3-byte CJK characters plus two digits).
        Dim byteArray As Byte() = System.Text.Encoding.GetEncoding("utf-8").GetBytes(json.ToString)     '序列化要发送的参数
        httpRequest.ContentLength = byteArray.Length      ' 设置请求内容长度
        Dim outstream = httpRequest.GetRequestStream    '获得请求数据流的写入对象
        outstream.Write(byteArray, 0, byteArray.Length)      ' 使用请求数据流的写入对象写入要传递的参数
        outstream.Close        '关闭数据流的写入对象
        outstream.Dispose        '销毁数据流的写入对象
        ' With no handler here, a timeout after 5000 ms or an error status makes GetResponse
        ' throw, and the exception leaves this Sub.
        Dim response = httpRequest.GetResponse     '得到响应结果
        Dim rstream As Stream = response.GetResponseStream       '获取响应的数据流
        Dim reader As StreamReader = New StreamReader(rstream)      '放入流读取器
        Dim responseStr As String = reader.ReadToEnd      '读取流中的内容
        response.Close
        rstream.Close
        reader.Close
        MsgBox(responseStr)
    End Sub

    Sub AT2yB738Ic2BumcgX(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_畅皓进销存").Show()
    End Sub

    Sub AWO9WFm3bPdx0lL6O(ByVal e As Foxtable.ControlEventArgs)
        ' AddNew makes the new row Current, so each assignment below fills that row from the
        ' matching control whose name ends in "1".
        Tables(e.Form.Name + "_Table2").AddNew

        Tables(e.Form.Name + "_Table2").Current("收款单位") = e.Form.Controls("收款单位1").text
        Tables(e.Form.Name + "_Table2").Current("收款帐号") = e.Form.Controls("收款帐号1").text
        Tables(e.Form.Name + "_Table2").Current("收款地区") = e.Form.Controls("收款地区1").text
        Tables(e.Form.Name + "_Table2").Current("收款银行") = e.Form.Controls("收款银行1").text
        Tables(e.Form.Name + "_Table2").Current("收款人地区代码") = e.Form.Controls("收款人地区代码1").text
        Tables(e.Form.Name + "_Table2").Current("收款行别名称") = e.Form.Controls("收款行别名称1").text
        Tables(e.Form.Name + "_Table2").Current("收款行别代码") = e.Form.Controls("收款行别代码1").text
        Tables(e.Form.Name + "_Table2").Current("收款银行代码") = e.Form.Controls("收款银行代码1").text
        Tables(e.Form.Name + "_Table2").Current("帐户别名") = e.Form.Controls("帐户别名1").text
        Tables(e.Form.Name + "_Table2").Current("电子邮箱") = e.Form.Controls("电子邮箱1").text

        ' The row is saved before the inputs are cleared, so the values are persisted and the form
        ' is empty for the next entry.
        Tables(e.Form.Name + "_Table2").Current.Save

        e.Form.Controls("收款单位1").text = ""
        e.Form.Controls("收款帐号1").text = ""
        e.Form.Controls("收款地区1").text = ""
        e.Form.Controls("收款银行1").text = ""
        e.Form.Controls("收款人地区代码1").text = ""
        e.Form.Controls("收款行别名称1").text = ""
        e.Form.Controls("收款行别代码1").text = ""
        e.Form.Controls("收款银行代码1").text = ""
        e.Form.Controls("帐户别名1").text = ""
        e.Form.Controls("电子邮箱1").text = ""
    End Sub

    ''' <summary>
    ''' The passed text is "wId|cInvId" or "wId|cInvId|batchNum". For example "3|15|B01" loads rows
    ''' with wId = 3, cInvId = 15 and batchNum 'B01', while "3|15" ignores batch. CInt throws if
    ''' either of the first two parts is not numeric.
    ''' </summary>
    Sub AHsSlPMUQZlS4WwtN(ByVal e As Foxtable.FormEventArgs)
        Dim text As String = Vars("窗口传递参数文本")
        Dim wId As Integer = CInt(text.Split("|")(0))
        Dim cInvId As Integer = CInt(text.Split("|")(1))

        Dim tReason As String
        Dim batchNum As String
        If text.Split("|").Length = 3 Then
            tReason = "批次相关"
            batchNum = text.Split("|")(2)
        End If
        Dim inwarehouseTable As Table = Tables(e.Form.Name + "_Table1")
        inwarehouseTable.DataTable.AddUserStyle("入库", Color.White, Color.Lime)
        inwarehouseTable.DataTable.AddUserStyle("出库", Color.White, Color.Red)
        inwarehouseTable.DataTable.DataCols("cInvNumStorage").SetFormat("0.00")

        Dim colineNames As String() = {"logType", "fType", "cInvName", "cInvStd", "cInvNum", "cInvNumStorage", "formNum", "createTime", "cInvUnit"}
        Dim captions As String() = {"出入库类型", "单据类型", "物料名称", "规格", "变动数量", "余量", "单据号", "变动日期", "单位"}
        ' The two arrays are paired by index, so a column name and its caption must sit at the
        ' same position.
        For i = 0 To colineNames.Length - 1
            Tables(e.Form.Name + "_Table1").Cols(colineNames(i)).Caption = captions(i)

        Next
        ' The header is rebuilt after the captions are set, so the new captions show.
        Tables(e.Form.Name + "_Table1").DataTable.BuildHeader()
        If tReason = "批次相关" Then
            ' Single quotes in the batch number are doubled so it stays inside the quoted literal:
            ' A'1 becomes 'A''1'.
            inwarehouseTable.DataTable.LoadFilter = "wId = " & wId & " and cInvId = " & cInvId & " and batchNum ='" & batchNum.Replace("'", "''") & "'"
        Else
            inwarehouseTable.DataTable.LoadFilter = "wId = " & wId & " and cInvId = " & cInvId
        End If
        inwarehouseTable.DataTable.Load()
        ' Sorting newest first puts the latest stock change at the top.
        inwarehouseTable.Sort = "createTime desc"
    End Sub

    Sub AjIHF4ia1128HRrco(ByVal e As Foxtable.ControlEventArgs)
        Dim xingming As String = e.Form.Controls("姓名").text.trim
        Dim lxdh As String = e.Form.Controls("联系电话").text.trim
        ' At least one of name or phone is required, and blanks are trimmed first.
        If xingming = "" And lxdh = "" Then
            MsgBox("请数据检索信息")
            Exit Sub
        End If
        Dim list As New List(Of String)
        If xingming = "" Then

        Else
            list.Add("姓名 like '%" & xingming.Replace("'", "''") & "%'")
        End If

        If lxdh = "" Then

        Else
            ' The phone condition also excludes values containing "@". With name "张" and phone
            ' "138" the filter is 姓名 like '%张%' AND 联系电话 like '%138%' and 联系电话 not like '%@%'.
            list.Add("联系电话 like '%" & lxdh.Replace("'", "''") & "%' and " & "联系电话 not like '%@%'")
        End If

        Dim filter As String = String.Join(" AND ", list.ToArray)

        With Tables(e.Form.Name + "_Table1")

            .DataTable.LoadFilter = filter
            ' LoadTop with a descending _Identify order loads at most the ten rows with the
            ' highest _Identify.
            .DataTable.LoadTop = 10
            .DataTable.LoadOrder = "_Identify desc"
            .DataTable.Load()
        End With
    End Sub

    Sub A2c5f44VK70bpRSMK(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = e.Form.Controls("Table1").Table
        Dim text As String = e.Form.Controls("TextBox1").value
        Dim votes As String = e.Form.Controls("ComboBox1").value
        ' A row is added only when both TextBox1 and ComboBox1 have values.
        If text = "" OrElse votes = "" Then
            Exit Sub
        End If
        t.AddNew()
    End Sub

    Sub AP4RF38OwPp9lXL1X(ByVal e As Foxtable.ControlEventArgs)
        Dim ofd As New OpenFileDialog
        ofd.Filter = "Access文件|*.mdb"
        ofd.Multiselect = True
        If ofd.ShowDialog = DialogResult.OK Then
            ' Each chosen .mdb file is merged from its "Chinese" table, with 户口 mapped to 籍贯 and
            ' 教育经历 to 学校专业. The status flag is set before each Merge and cleared after it.
            For Each fn As String In ofd.FileNames
                Vars("简历添加状态") = "导入51简历"
                With New Merger
                    .SourcePath = fn
                    .SourceTableName = "Chinese"

                    .DataTableName = "凤凰号_人才库"
                    .FieldMaps.Add("户口", "籍贯")
                    .FieldMaps.Add("教育经历", "学校专业")

                    .Merge()
                    Vars("简历添加状态") = ""
                End With
            Next
        End If
    End Sub

    Sub ADPre3nClGWjByp9Q(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name + _
         "_Table1")
        Dim list As New List(Of String)
        If e.Form.Controls("startTime").value IsNot Nothing Then
            list.Add("scanning_time >='" & e.Form.Controls("startTime").value & "'")
        End If
        If e.Form.Controls("endTime").value IsNot Nothing Then
            ' Adding one day and using a strict "<" includes the whole end day: end date D becomes
            ' scanning_time < D+1.
            list.Add("scanning_time <'" & e.Form.Controls("endTime").value.adddays(1) & "'")
        End If
        ' Choosing "是" in either combo adds a flag condition. All conditions are joined with " and
        ' ".
        If e.Form.Controls("can_board").text = "是" Then
            list.Add("can_board = 1 ")
        End If
        If e.Form.Controls("be_duplicate").text = "是" Then
            list.Add("be_duplicate= 0 ")
        End If
        Dim filter As String = String.Join(" and ", list.ToArray)
        t.DataTable.LoadFilter = filter
        t.DataTable.Load()
    End Sub

    Sub AAnKjWSTWqYZZyefm(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name + "_Table1").DataTable.LoadFilter = "   雇佣状态='离职' and 职员身份 ='销售'  "
        Tables(e.Form.Name + "_Table1").DataTable.Load()
    End Sub

    Sub AEpbjkdQbL9TCJ1ro(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name + "_Table1")
        Dim cstable As Table = Tables(e.Form.Name + "_Table2")
        If t.Current Is Nothing Then
            MsgBox("未选中数据")
            Exit Sub
        End If
        Dim tv As Foxtable.WinForm.TreeView = e.Form.Controls("treeview1")
        If tv.SelectedNode Is Nothing Then
            MsgBox("未选中位置")
            Exit Sub
        End If
        ' The selected node's Name holds the target site id, and the conversion to Integer throws
        ' if it is not numeric.
        Dim sSiteId As Integer = tv.SelectedNode.Name

        ' The id and old site are read before Delete, because the current row cannot be used after
        ' it is removed.
        Dim cInvSiteId As Integer = t.Current("sSiteId")
        Dim cInvId As Integer = t.Current("id")
        Functions.Execute("变更存放位置", cInvId, cInvSiteId, sSiteId)
        t.Current.Delete()

        Dim filter As String = e.Form.Controls("loadFilter").text
        ' The text from the loadFilter control gets the new site appended: "a=1" with site 7
        ' becomes "a=1 and sSiteId =7".
        cstable.DataTable.LoadFilter = filter & " and sSiteId =" & sSiteId
        cstable.DataTable.Load()
    End Sub

    Sub ArUHShOmhYhU4nq5p(ByVal e As Foxtable.ControlEventArgs)
        ' Copies the name of the control that raised the event into textBox2.
        e.Form.Controls("textBox2").Value = e.Sender.Name
    End Sub

    Sub AGzWAh9cZHBQwhNNl(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables("销售纯销表")
        Forms("进度条").Open()
        Dim pb As Foxtable.WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")
        ' The maximum equals the row count, so the bar is full after the last row. The form title
        ' shows the count and the current value, such as "12|X".
        pb.Maximum = t.Rows.Count
        pb.Minimum = 0
        pb.Value = 0
        For Each r As Row In t.Rows
            pb.Value += 1
            Functions.Execute("进销存通过三级分销创建库存点", r("三级分销"))
            Forms("进度条").Text = CInt(pb.Value) & "|" & r("三级分销")
        Next
        Forms("进度条").Close()
    End Sub

    Sub AN6q51mi4r1zytdst(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub A66LqwgBrhAUbkzK3(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Sub ATLhELR8A6nclR23R(ByVal e As Foxtable.FormEventArgs)
        Dim cdatetime As DateTime = Functions.Execute("返回当前薪资年月")
        e.Form.Controls("belongedYear").value = cdatetime.Year
        e.Form.Controls("belongedMonth").value = cdatetime.Month
        ' The year and month are set first so that button1's click handler runs with them already
        ' filled in. The header function then runs on Table1.
        e.Form.Controls("button1").performClick()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

End Module
