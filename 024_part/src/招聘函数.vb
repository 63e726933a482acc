Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json.Linq

''' <summary>The application's recruitment functions, called through Functions.Execute.</summary>
Public Module 招聘函数

    ''' <summary>Links the resume Args(1) to the sales hiring request Args(0): a row of the link table
    ''' 招聘模块_销售招聘需求_关联候选人, loaded when not loaded yet. True when the link is made, False when it
    ''' was there already.</summary>
    Public Function 创建销售招聘需求和简历关联(ByVal ParamArray Args() As Object) As Object
        Const name As String = "招聘模块_销售招聘需求_关联候选人"
        If Not DataTables.Contains(name) Then DataTables.Load(name)
        Dim requestId As Integer = CInt(Args(0)), resumeId As Integer = CInt(Args(1))
        If DataTables(name).Find("requestId = " & requestId & " And resumeId = " & resumeId) IsNot Nothing Then Return False
        Dim link As Foxtable.DataRow = DataTables(name).AddNew()
        link("requestId") = requestId
        link("resumeId") = resumeId
        link.Save()
        Return True
    End Function

    Private ReadOnly 销售职位 As String() = {"高级医药代表", "医药代表", "销售总监", "销售经理", "销售主管", "区域经理", "销售组长", "协调代表", "销售代表", "校园大使", "营销管培生"}

    ''' <summary>Classifies the position Args(0) of the resume library: "销售" for the sales positions the
    ''' library and the staff file use (医药代表, 销售经理, 营销管培生 ...), "非销售" for any other.</summary>
    Public Function 简历库判断销售非销售(ByVal ParamArray Args() As Object) As Object
        Return If(Array.IndexOf(销售职位, CStr(Args(0) & "").Trim()) >= 0, "销售", "非销售")
    End Function

    ''' <summary>The standard wage component Args(2) ("wage1" or "wage2") of an offer for the person type Args(0),
    ''' education Args(1) and contract type Args(3), from the standard wages (lyg_hr_standard_wage: personType,
    ''' education, contractType, job, wage1, wage2): the row of the job Args(4) when given and there, else the
    ''' row that names no job. 0 when none fits.</summary>
    Public Function 简历库返回标准薪资(ByVal ParamArray Args() As Object) As Object
        Dim wages As Foxtable.DataTable = 全表("lyg_hr_standard_wage")
        Dim filter As String = "personType = " & 文本值(Args(0)) & " And education = " & 文本值(Args(1)) & " And contractType = " & 文本值(Args(3))
        Dim r As Foxtable.DataRow = Nothing
        If Args.Length > 4 AndAlso CStr(Args(4) & "") > "" Then r = wages.Find(filter & " And job = " & 文本值(Args(4)))
        If r Is Nothing Then r = wages.Find(filter & " And (job Is Null Or job = '')")
        Return If(r Is Nothing, 0, r(CStr(Args(2))))
    End Function

    ''' <summary>The statutory retirement date of a person of the sex Args(0) ("男"/"女") born on Args(1): 60 for men
    ''' and 55 for women, each later by the months that the 2025 reform adds (one month for every four months
    ''' of birth from January 1965 for men, January 1970 for women, up to 36). A birthday that the month lacks
    ''' falls on that month's last day.</summary>
    Public Function 计算退休日期(ByVal ParamArray Args() As Object) As Object
        Dim birthday As Date = CDate(Args(1))
        Dim male As Boolean = CStr(Args(0)) = "男"
        Dim since As Integer = (birthday.Year - If(male, 1965, 1970)) * 12 + birthday.Month - 1
        Dim delay As Integer = If(since < 0, 0, Math.Min(36, since \ 4 + 1))
        Return birthday.AddYears(If(male, 60, 55)).AddMonths(delay)
    End Function

    ''' <summary>Creates the performance-evaluation relation of the evaluator Args(0) to the evaluated Args(1)
    ''' (lyg_hr_evaluate_relation: evaluateStaffId, evaluatedStaffId, selfEvaluateTempleteId, detailId, 架构) for
    ''' the evaluation round Args(3), with the self-evaluation template Args(2) and the structure Args(4). False
    ''' when the round holds that relation already.</summary>
    Public Function 创建绩效评估关系(ByVal ParamArray Args() As Object) As Object
        Dim relations As Foxtable.DataTable = 全表("lyg_hr_evaluate_relation")
        If relations.Find("evaluateStaffId = " & 文本值(Args(0)) & " And evaluatedStaffId = " & 文本值(Args(1)) & " And detailId = " & CLng(Args(3))) IsNot Nothing Then Return False
        Dim r As Foxtable.DataRow = relations.AddNew()
        r("evaluateStaffId") = CStr(Args(0))
        r("evaluatedStaffId") = CStr(Args(1))
        r("selfEvaluateTempleteId") = CLng(Args(2))
        r("detailId") = CLng(Args(3))
        r("架构") = CStr(Args(4) & "")
        r.Save()
        Return True
    End Function

    ''' <summary>Initialises the annual leave (lyg_hr_annual_leave: 员工编号, 员工姓名, 年度, 开始工作日期, 入职日期,
    ''' 年假天数) of this year and of the year two months back (the leave window's default year): a row for each
    ''' staff in service (雇佣状态 在职) who has none, and each of those rows' 年假天数 computed afresh by
    ''' GetAnnualHoliday from the staff's 开始工作日期 and 入职日期 (-1, as for a date it refuses, when one is
    ''' missing). Returns the number of rows made.</summary>
    Public Function 初始化年假数据(ByVal ParamArray Args() As Object) As Object
        Dim leaves As Foxtable.DataTable = 全表("lyg_hr_annual_leave")
        Dim staffs As List(Of Foxtable.DataRow) = 全表("基础档案_员工").DataRows.FindAll(Function(s) s("雇佣状态") = "在职")
        Dim made As Integer = 0
        For Each year As Integer In {Date.Today.Year, Date.Today.AddMonths(-2).Year}.Distinct()
            For Each staff As Foxtable.DataRow In staffs
                Dim r As Foxtable.DataRow = leaves.Find("员工编号 = " & 文本值(staff("员工编号")) & " And 年度 = " & 文本值(year))
                If r Is Nothing Then
                    r = leaves.AddNew()
                    r("员工编号") = staff("员工编号")
                    r("年度") = year
                    made += 1
                End If
                For Each col As String In {"员工姓名", "开始工作日期", "入职日期"}
                    r(col) = staff(col)
                Next
                r("年假天数") = If(staff.IsNull("开始工作日期") OrElse staff.IsNull("入职日期"), -1, GetAnnualHoliday(staff("开始工作日期"), staff("入职日期"), year))
            Next
        Next
        leaves.Save()
        Return made
    End Function

    '考试系统接口地址(新琅琊阁平台)
    Public ExamApiHost As String = "http://" & newLygIp

    ''' <summary>The exam papers of the subject Args(0) in the exam system: its JSON answer, whose data lists each
    ''' paper's name and id.</summary>
    Public Function 获取指定科目的试卷列表(ByVal ParamArray Args() As Object) As Object
        Using web As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
            Return web.DownloadString(ExamApiHost & "/api/paper/list?subjectId=" & Uri.EscapeDataString(CStr(Args(0))))
        End Using
    End Function

    ''' <summary>Adds the candidate of the resume Args(0), named Args(1), with the phone Args(2) and the mail
    ''' Args(3), to the pre-job exam list (lyg_hr_pre_job_exam: resumeId, username, name, phone, email,
    ''' exam_status): the user name is the phone number, the account not opened yet (未开启). False when the
    ''' resume is in the list already.</summary>
    Public Function 添加到预上岗考试列表中(ByVal ParamArray Args() As Object) As Object
        Dim list As Foxtable.DataTable = 全表("lyg_hr_pre_job_exam")
        If list.Find("resumeId = " & CLng(Args(0))) IsNot Nothing Then Return False
        Dim r As Foxtable.DataRow = list.AddNew()
        r("resumeId") = CLng(Args(0))
        r("username") = CStr(Args(2)).Trim()
        r("name") = CStr(Args(1)).Trim()
        r("phone") = CStr(Args(2)).Trim()
        r("email") = CStr(Args(3)).Trim()
        r("exam_status") = "未开启"
        r.Save()
        Return True
    End Function

    ''' <summary>Opens the exam account of the user Args(0) of the pre-job exam list in the exam system, with the
    ''' candidate's name, phone and mail. Returns the system's JSON answer (code "200" when opened).</summary>
    Public Function 开通预上岗考试账号(ByVal ParamArray Args() As Object) As Object
        Dim account As New JObject From {{"username", CStr(Args(0) & "")}}
        Dim r As Foxtable.DataRow = 全表("lyg_hr_pre_job_exam").Find("username = " & 文本值(Args(0)))
        If r IsNot Nothing Then
            For Each col As String In {"name", "phone", "email"}
                account(col) = CStr(r(col))
            Next
        End If
        Using web As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
            web.Headers(System.Net.HttpRequestHeader.ContentType) = "application/json"
            Return web.UploadString(ExamApiHost & "/api/account/open", account.ToString())
        End Using
    End Function

    '短信网关接口地址
    Public SmsApiHost As String = "http://sms.corp.example"
    '简历库网页系统地址
    Public ResumeWebHost As String = "http://hr.corp.example/resume"

    ''' <summary>Sends the onboarding text to the new staff Args(0) (员工编号) through the SMS gateway: signed with
    ''' the short name of the staff's company (lyg_basic_company: companyName, companyShortName; the staff's
    ''' company is 劳动合同类型), it gives the staff number and company mailbox. True when the gateway takes
    ''' it; False when the staff, the company's short name or an 11-digit mobile (通讯电话) is missing, or the
    ''' gateway refuses.</summary>
    Public Function 发送入职短信(ByVal ParamArray Args() As Object) As Object
        Dim staff As Foxtable.DataRow = 全表("基础档案_员工").Find("员工编号 = " & 文本值(Args(0)))
        If staff Is Nothing OrElse Not Text.RegularExpressions.Regex.IsMatch(CStr(staff("通讯电话")), "^[0-9]{11}$") Then Return False
        Dim company As Foxtable.DataRow = 全表("lyg_basic_company").Find("companyName = " & 文本值(staff("劳动合同类型")))
        If company Is Nothing OrElse company("companyShortName") = "" Then Return False
        Dim content As String = "【" & company("companyShortName") & "】" & staff("员工姓名") & "您好,欢迎加入" & company("companyName") & "!您的工号为" & staff("员工编号") & ",公司邮箱为" & staff("公司邮箱") & ",请于入职当日登录。"
        Using web As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
            web.Headers(System.Net.HttpRequestHeader.ContentType) = "application/json"
            Dim answer As JObject = JObject.Parse(web.UploadString(SmsApiHost & "/sms/send", New JObject From {{"mobile", CStr(staff("通讯电话"))}, {"content", content}}.ToString()))
            Return CInt(answer("code")) = 0
        End Using
    End Function

    ''' <summary>The single-sign-on address of the resume-library web system for the signed-in user: the staff
    ''' number, the time (Unix seconds) and their MD5 signature with the key keyEncrypt1.</summary>
    Public Function 生成简历库单点登录(ByVal ParamArray Args() As Object) As Object
        Dim stamp As String = CStr(timeStamp(Now))
        Return ResumeWebHost & "/sso?staffId=" & encodeURI(_UserID) & "&timestamp=" & stamp & "&sign=" & MD5(_UserID & stamp & keyEncrypt1, 32)
    End Function

    ''' <summary>Adds the candidate of the resume Args(0) (V招聘模块_招聘人才库: _Identify, 姓名, 职位, 联系电话, 个人邮箱)
    ''' to the staff waiting to join: a staff record (基础档案_员工) in service whose provisional number is "1" and
    ''' the resume's id (the waiting list is the staff in service numbered 1...), with the candidate's name,
    ''' position, phone and mail and the staff kind that the position gives. False when the resume is unknown
    ''' or waiting already.</summary>
    Public Function 添加到待入职(ByVal ParamArray Args() As Object) As Object
        Dim cv As Foxtable.DataRow = 全表("V招聘模块_招聘人才库").Find("_Identify = " & CLng(Args(0)))
        If cv Is Nothing Then Return False
        Dim staffs As Foxtable.DataTable = 全表("基础档案_员工")
        Dim id As String = "1" & CLng(Args(0)).ToString("00000")
        If staffs.Find("员工编号 = " & 文本值(id)) IsNot Nothing Then Return False
        Dim staff As Foxtable.DataRow = staffs.AddNew()
        staff("员工编号") = id
        staff("员工姓名") = cv("姓名")
        staff("职位") = cv("职位")
        staff("通讯电话") = cv("联系电话")
        staff("个人邮箱") = cv("个人邮箱")
        staff("职员身份") = 简历库判断销售非销售(cv("职位"))
        staff("雇佣状态") = "在职"
        staff.Save()
        Return True
    End Function

    ''' <summary>Rebuilds the status tree (TreeView1) of the resume library window V招聘模块_招聘人才库 from the
    ''' resumes of V招聘模块_招聘人才库: a root "全部(n)" named 0, under it a node for each status 1 to 28 named
    ''' by its number (the names the tree's NodeClick loads by) and showing "status(count)"; status 22 (优秀人才集)
    ''' counts the resumes marked 优秀人才集 = 1.</summary>
    Public Function 刷新简历库状态(ByVal ParamArray Args() As Object) As Object
        Dim counts As New Dictionary(Of Integer, Long)
        Dim total As Long = 0
        For Each r As Foxtable.DataRow In 参数命令(DtSourceOne, "Select 状态, Count(*) As num From {V招聘模块_招聘人才库} Where 状态 Is Not Null Group By 状态").ExecuteReader().DataRows
            If Not IsNumeric(r("状态")) Then Continue For
            counts(CInt(r("状态"))) = If(counts.ContainsKey(CInt(r("状态"))), counts(CInt(r("状态"))), 0) + CLng(r("num"))
            total += CLng(r("num"))
        Next
        counts(22) = CLng(参数命令(DtSourceOne, "Select Count(*) From {V招聘模块_招聘人才库} Where 优秀人才集 = 1").ExecuteScalar())
        Dim tree As Foxtable.WinForm.TreeView = Forms("V招聘模块_招聘人才库").Controls("TreeView1")
        tree.Nodes.Clear()
        Dim root As Foxtable.WinForm.TreeNode = tree.Nodes.Add("0", "全部(" & total & ")")
        For status As Integer = 1 To 28
            root.Nodes.Add(CStr(status), GetHRStatus(status) & "(" & If(counts.ContainsKey(status), counts(status), 0) & ")")
        Next
        Return Nothing
    End Function

    ''' <summary>Updates today's statistics of the direct managers (lyg_hr_direct_manager_stat: statDate, managerId,
    ''' managerName, staffCount, newCount): for each superior (上级编号, 上级姓名) of staff in service (基础档案_员工,
    ''' 雇佣状态 在职), today's row (made when missing) takes the number of those staff and of those who joined
    ''' today (入职日期). Returns the number of managers counted.</summary>
    Public Function 更新直管干部当日新增统计情况(ByVal ParamArray Args() As Object) As Object
        Dim managers = 全表("基础档案_员工").DataRows.Where(Function(s) s("雇佣状态") = "在职" AndAlso CStr(s("上级编号")) > "").GroupBy(Function(s) CStr(s("上级编号"))).ToList()
        Dim stats As Foxtable.DataTable = 全表("lyg_hr_direct_manager_stat")
        For Each manager In managers
            Dim r As Foxtable.DataRow = stats.DataRows.Find(Function(x) x("managerId") = manager.Key AndAlso Not x.IsNull("statDate") AndAlso CDate(x("statDate")).Date = Date.Today)
            If r Is Nothing Then
                r = stats.AddNew()
                r("statDate") = Date.Today
                r("managerId") = manager.Key
            End If
            r("managerName") = manager.First()("上级姓名")
            r("staffCount") = manager.Count()
            r("newCount") = manager.Count(Function(s) Not s.IsNull("入职日期") AndAlso CDate(s("入职日期")).Date = Date.Today)
        Next
        stats.Save()
        Return managers.Count
    End Function
End Module
