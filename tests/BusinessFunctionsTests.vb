Imports Foxtable
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>The application's functions for outside systems, mail, assets, meetings and sales printouts (024_part),
''' called as the application calls them: Functions.Execute, on a session whose data source 瓜道士数据源 is the
''' session's SQLite file.</summary>
Public Class BusinessFunctionsTests
    ''' <summary>
    ''' Folder returned by Start; every file the tests create lives under it, including data.db,
    ''' u8.db and the attachment files.
    ''' </summary>
    Private ReadOnly dir As String

    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so every test gets this setup again. Start must
    ''' run before the data source is registered, because the file path depends on its result, and
    ''' the current user is E1 before any function runs.
    ''' </summary>
    Public Sub New()
        dir = Start()
        Connections.Add(DtSourceOne, IO.Path.Combine(dir, "data.db"))
        _UserID = "E1"
    End Sub

    ''' <summary>
    ''' Points newLygIp at the test server and newLygDevIp at port 9 on loopback. Every call passes
    ''' "pro", so the token, the upload and the message must all go to newLygIp, or they reach
    ''' nothing.
    ''' </summary>
    <Fact>
    Public Sub LygTokenUploadAndMessageGoToTheServerTheSettingNames()
        ' Using stops the server at the end of the test, even when an assertion fails.
        Using lyg As New LygPlatform.LygServer
            lyg.AddClient(newLygClientId, newLygClientSecret)
            newLygIp = lyg.HostAndPort
            newLygDevIp = "127.0.0.1:9"
            ' The token comes back as the server's JSON text, and the later calls take it
            ' unchanged.
            Dim token As String = Functions.Execute("获取新琅琊阁token", "pro")
            Assert.Equal("Bearer", CStr(JObject.Parse(token)("token_type")))
            Dim file As String = IO.Path.Combine(dir, "附件.txt")
            IO.File.WriteAllText(file, "内容")
            Dim uuid As String = Functions.Execute("新琅琊阁上传文件_HttpWebRequest", token, file, "pro")
            Assert.Equal({"附件.txt", "内容"}, {lyg.Files(uuid).Key, Text.Encoding.UTF8.GetString(lyg.Files(uuid).Value)})
            Dim attachments As New JArray From {New JObject From {{"name", "附件.txt"}, {"uuid", uuid}}}
            Dim answer As JObject = Functions.Execute("发送站内信", token, "E1", "张三", False, "E2, E3", "标题", "正文", "", "E4", False, True, "pro", True, attachments)
            Assert.True(CBool(answer("success")))
            Dim sent As JObject = Nothing
            ' TryDequeue returns False when the server got no message, so this shows that exactly
            ' one send reached it.
            Assert.True(lyg.Messages.TryDequeue(sent))
            Assert.Equal({"E2", "E3"}, sent("toIds").Values(Of String)())
            Assert.Equal({0, 1}, {sent("ccIds").Count(), sent("bccIds").Count()})
            Assert.Equal(uuid, CStr(sent("attachments")(0)("uuid")))
        End Using
    End Sub

    ''' <summary>
    ''' Without "pro", every call here uses newLygDevIp. The test checks that each refusal comes
    ''' back as a value: an empty string or success False. The last line checks that no refused send
    ''' was queued.
    ''' </summary>
    <Fact>
    Public Sub LygRefusalsReachTheCaller()
        Using lyg As New LygPlatform.LygServer
            newLygDevIp = lyg.HostAndPort
            ' no "pro": the other server; an unknown client gets no token
            Assert.Null(JObject.Parse(Functions.Execute("获取新琅琊阁token"))("access_token"))
            lyg.AddClient(newLygClientId, newLygClientSecret)
            Dim token As String = Functions.Execute("获取新琅琊阁token")
            ' Well-formed token text whose access token the server never issued.
            Dim bad As String = "{""token_type"":""Bearer"",""access_token"":""x""}"
            Dim file As String = IO.Path.Combine(dir, "a.txt")
            IO.File.WriteAllText(file, "a")
            ' A rejected token and a missing file both give an empty string instead of a uuid.
            Assert.Equal({"", ""}, {Functions.Execute("新琅琊阁上传文件_HttpWebRequest", bad, file, ""), Functions.Execute("新琅琊阁上传文件_HttpWebRequest", token, IO.Path.Combine(dir, "none.txt"), "")})
            Dim unknown As New JArray From {New JObject From {{"uuid", "u1"}}}
            ' The uuid u1 was never uploaded. The answer carries success False, and its msg names
            ' the unknown uuid.
            Dim answer As JObject = Functions.Execute("发送站内信", token, "E1", "张三", False, "E2", "标题", "正文", "", "", False, True, "", True, unknown)
            Assert.False(CBool(answer("success")))
            Assert.Contains("u1", CStr(answer("msg")))
            ' With the bad token the answer is still a JObject that can be indexed, with success
            ' False.
            Assert.False(CBool(Functions.Execute("发送站内信", bad, "E1", "张三", False, "E2", "标题", "正文", "", "", False, True, "", False, New JArray)("success")))
            Assert.True(lyg.Messages.IsEmpty)
        End Using
    End Sub

    ''' <summary>
    ''' sendMailAuto returns True or False instead of throwing: False for an empty recipient and
    ''' False when nothing listens on mailHost. sendboxfrommsg splits a comma-separated recipient
    ''' list.
    ''' </summary>
    <Fact>
    Public Sub MailsGoToTheMailServerAndAFailureIsReported()
        Using smtp As New Smtp.SmtpServer
            ' The SMTP test server listens on loopback, so the host setting must point there
            ' before the first send.
            mailHost = "127.0.0.1"
            Assert.True(Functions.Execute("sendMailAuto", "工资条", "<b>实发</b>", "hr@mail.example", "a@corp.example", "工资条", ""))
            Dim mail As Smtp.ReceivedMail = Nothing
            ' TryTake waits up to 10000 ms for the mail and returns False if none arrives in that
            ' time.
            Assert.True(smtp.Messages.TryTake(mail, 10000))
            Assert.Equal({"hr@mail.example", "a@corp.example"}, {mail.From, mail.Recipients(0)})
            ' The body goes out as HTML, so the raw message data carries a text/html content type.
            Assert.Contains("text/html", mail.Data)
            Assert.False(Functions.Execute("sendMailAuto", "工资条", "x", "hr@mail.example", "", "工资条", ""))
            Functions.Execute("sendboxfrommsg", "报销流转", "b@corp.example,hr.notice@company.example", "年:2024")
            Assert.True(smtp.Messages.TryTake(mail, 10000))
            Assert.Equal({"msg@company.example", "b@corp.example", "hr.notice@company.example"}, {mail.From, mail.Recipients(0), mail.Recipients(1)})
            ' The list splits into exactly two recipients, with no empty or trimmed-away extras.
            Assert.Equal(2, mail.Recipients.Count)
        End Using
        ' The server was disposed when the Using block ended, so the same call now fails and the
        ' function reports False.
        mailHost = "127.0.0.1"
        Assert.False(Functions.Execute("sendMailAuto", "工资条", "x", "hr@mail.example", "a@corp.example", "工资条", ""))
    End Sub
End Class

Partial Public Class BusinessFunctionsTests
    ''' <summary>
    ''' 变更存放位置 takes the card id, the site it is moving from and the site it is moving to. The move
    ''' happens only when the from-site equals the card's current sSiteId. The new sSite is copied
    ''' from completeName in lyg_fa_cards_position.
    ''' </summary>
    <Fact>
    Public Sub AssetMovesOnlyFromItsSiteAndZeroClearsIt()
        Exec("create table lyg_fa_cards (id integer primary key, sSiteId integer, sSite text, sCompanyName text, newDeviceNum text)",
             "create table lyg_fa_cards_position (id integer primary key, completeName text)",
             "insert into lyg_fa_cards_position values (7, '德清/一号楼'), (8, '德清/二号楼')",
             "insert into lyg_fa_cards (id, sSiteId, sSite) values (1, 7, '德清/一号楼'), (2, 7, '德清/一号楼')")
        Functions.Execute("变更存放位置", 1, 7, 8)
        Functions.Execute("变更存放位置", 2, 8, 0)
        Assert.Equal("8:德清/二号楼", getScalar(DtSourceOne, "select sSiteId || ':' || sSite from lyg_fa_cards where id = 1"))
        Assert.Equal("7:德清/一号楼", getScalar(DtSourceOne, "select sSiteId || ':' || sSite from lyg_fa_cards where id = 2"))
        Functions.Execute("变更存放位置", 2, 7, 0)
        ' SQLite's || yields NULL when any operand is NULL, so the expected "0:" means sSite now
        ' holds an empty string, not NULL.
        Assert.Equal("0:", getScalar(DtSourceOne, "select sSiteId || ':' || sSite from lyg_fa_cards where id = 2"))
    End Sub

    ''' <summary>
    ''' A device code is the prefix, then the current year, then a three-digit sequence. The next
    ''' number is one past the highest existing code for the same company, prefix and year.
    ''' </summary>
    <Fact>
    Public Sub DeviceNumbersCountWithinCompanyTypeAndYear()
        ' The year comes from the clock, so the data and the expected codes follow whatever year
        ' the test runs in.
        Dim y As Integer = Date.Today.Year
        Exec("create table lyg_fa_cards (id integer primary key, sSiteId integer, sSite text, sCompanyName text, newDeviceNum text)",
             "insert into lyg_fa_cards (id, sCompanyName, newDeviceNum) values (1, '甲', 'AB" & y & "009'), (2, '甲', 'AB" & y & "010'), (3, '乙', 'AB" & y & "020'), (4, '甲', 'AC" & y & "030'), (5, '甲', 'AB" & (y - 1) & "040'), (6, '甲', null)")
        ' Company 甲 with prefix AB has 009 and 010 this year, giving 011. Row 3 belongs to 乙, row
        ' 4 has prefix AC and row 5 is last year's, so none of them count for 甲. Company 乙 gives
        ' 021. Prefix AA has no rows and starts at 001. The null newDeviceNum on row 6 is ignored.
        Assert.Equal({"AB" & y & "011", "AB" & y & "021", "AA" & y & "001"}, {Functions.Execute("自动生成新设备编码", "甲", "AB", 6, 1), Functions.Execute("自动生成新设备编码", "乙", "AB", 6, 1), Functions.Execute("自动生成新设备编码", "甲", "AA", 6, 1)})
        ' the year's first number: last year's numbers do not count
        Exec("delete from lyg_fa_cards where newDeviceNum like 'AB" & y & "%'")
        ' Only row 4 (prefix AC) and row 5 (last year's AB040) remain here, and the numbering
        ' still restarts at 001.
        Assert.Equal("AB" & y & "001", Functions.Execute("自动生成新设备编码", "甲", "AB", 6, 1))
    End Sub

    ''' <summary>
    ''' 更新设备维护年度计划 rebuilds one device's results for one year. A result already marked 已完成 is kept.
    ''' The unfinished June row is gone afterwards. The remaining dates step by keepFreqMonth from
    ''' each plan's base date.
    ''' </summary>
    <Fact>
    Public Sub MaintenancePlanKeepsWhatIsDoneAndPlansTheRestOfTheYear()
        ' keepFreqMonth is the step in months. The result rows copy the plan's staff and icon and
        ' point back to it through planId.
        Exec("create table lyg_fa_cards_keep_plan (id integer primary key, deviceId integer, keepPlan text, keepFreq text, keepFreqMonth integer, keepFreqIcon text, keepStaffId text, keepStaffName text, startDate datetime, recentDate datetime)",
             "create table lyg_fa_cards_keep_result (id integer primary key, planId integer, deviceId integer, keepPlan text, KeepFreq text, keepFreqIcon text, keepStaffId text, keepStaffName text, planDate datetime, status text, finishDate datetime, createTime datetime)",
             "insert into lyg_fa_cards_keep_plan values (1, 5, '清洁', '3个月', 3, '▲', 'E2', '李四', '2023-11-15 00:00:00', null), (2, 5, '校准', '6个月', 6, '●', 'E3', '王五', '2022-01-01 00:00:00', '2024-05-10 00:00:00'), (3, 6, '检查', '1个月', 1, '◆', 'E4', '赵六', '2024-01-01 00:00:00', null)",
             "insert into lyg_fa_cards_keep_result (planId, deviceId, planDate, status, finishDate) values (1, 5, '2024-05-15 00:00:00', '已完成', '2024-05-16 00:00:00'), (1, 5, '2024-06-01 00:00:00', '未完成', null)")
        ' Plan 1 has no recentDate. Starting on the 15th of November and stepping 3 months gives
        ' the 15th of February, May, August and November. The finished May row stands in for the
        ' May date. Plan 2 steps 6 months from recentDate (10 May), not from its January
        ' startDate, so it gives 10 November only.
        Functions.Execute("更新设备维护年度计划", 5, 2024)
        Assert.Equal("1:2024-02-15|1:2024-05-15|1:2024-08-15|1:2024-11-15|2:2024-11-10", getScalar(DtSourceOne, "select group_concat(planId || ':' || substr(planDate, 1, 10), '|') from (select * from lyg_fa_cards_keep_result order by planId, planDate)"))
        ' The new August row carries the plan's keepStaffName and keepFreqIcon.
        Assert.Equal("李四|▲", getScalar(DtSourceOne, "select keepStaffName || '|' || keepFreqIcon from lyg_fa_cards_keep_result where planDate like '2024-08%'"))
        ' Plan 3 belongs to device 6, so running for device 5 adds nothing for it.
        Assert.Equal(0L, getScalar(DtSourceOne, "select count(*) from lyg_fa_cards_keep_result where deviceId = 6"))
    End Sub
End Class

Partial Public Class BusinessFunctionsTests
    ''' <summary>
    ''' The amount splits into place values, highest first, and zero digits are dropped: 305 gives
    ''' 300 and 5 with no tens entry, 1234 gives four parts, and 0 gives an empty list.
    ''' </summary>
    <Fact>
    Public Sub MeetingAmountSplitsIntoItsPlaces()
        Assert.Equal({300, 5}, CType(Functions.Execute("会议金额分组", 305), List(Of Integer)))
        Assert.Equal({1000, 200, 30, 4}, CType(Functions.Execute("会议金额分组", 1234), List(Of Integer)))
        Assert.Empty(CType(Functions.Execute("会议金额分组", 0), List(Of Integer)))
    End Sub

    ''' <summary>
    ''' The result is "title|province|city". The test expects city 3301, whose two-character prefix
    ''' 33 has a province row. It does not expect 330102 or 4401, which has no 44 row. The month is
    ''' not zero-padded, and the forum title uses the province name where the other two titles use
    ''' the city.
    ''' </summary>
    <Fact>
    Public Sub MeetingNamesTakeACityOfAKnownProvinceOrSayError()
        Exec("create table 基础档案_行政区域 (_Identify integer primary key, 地区编码 text, 地区名称 text)",
             "insert into 基础档案_行政区域 (地区编码, 地区名称) values ('33', '浙江'), ('3301', '杭州'), ('330102', '上城'), ('4401', '广州')")
        Assert.Equal("2024年3月杭州城市会|浙江|杭州", Functions.Execute("生成城市会名称", 2024, 3))
        Assert.Equal("2024年3月浙江学术论坛|浙江|杭州", Functions.Execute("生成学术论坛名称", 2024, 3))
        Assert.Equal("2024年12月杭州沙龙会|浙江|杭州", Functions.Execute("生成沙龙会名称", 2024, 12))
        ' With its province row gone, 3301 no longer qualifies and no other city does, so the
        ' function returns the string "error".
        Exec("delete from 基础档案_行政区域 where 地区编码 = '33'")
        Assert.Equal("error", Functions.Execute("生成城市会名称", 2024, 3))
    End Sub
End Class

Partial Public Class BusinessFunctionsTests
    ''' <summary>
    ''' The printout functions get only the order id, so the order rows are loaded into the 订单 grid
    ''' first.
    ''' </summary>
    <Fact>
    Public Sub OrderPrintoutTakesTheOrdersItemsFromTheLoadedOrderTable()
        Exec("create table 订单 (_Identify integer primary key, orderId text, orderType text, receiveName text, receivePhone text, address text, goodsTitle text, beFree integer)",
             "insert into 订单 (orderId, orderType, receiveName, receivePhone, address, goodsTitle, beFree) values ('M1', '商城', '张三', '138', '杭州', '畅迪1号', 0), ('M2', '商城', '李四', '139', '广州', '畅迪2号', 0), ('M1', '商城', '张三', '138', '杭州', '药盒', 1)")
        Grid("订单", "select * from 订单")
        ' The header table holds the order id at (0,1), the receiver at (1,1), the phone at (1,3)
        ' and the address at (3,1) spanning three columns. Cell (2,3) stays empty for this data.
        Dim head As C1.C1Preview.RenderTable = Functions.Execute("打印销售订单表头", "M1")
        Assert.Equal({"M1", "张三", "138", "杭州", ""}, {head.Cells(0, 1).Text, head.Cells(1, 1).Text, head.Cells(1, 3).Text, head.Cells(3, 1).Text, head.Cells(2, 3).Text})
        Assert.Equal(3, head.Cells(3, 1).SpanCols)
        ' One header row plus one row per item of order M1 gives 3 rows. Column 0 numbers the
        ' items from 1, and column 2 shows "是" only where beFree is 1.
        Dim items As C1.C1Preview.RenderTable = Functions.Execute("打印销售明细表", "M1")
        Assert.Equal(3, items.Rows.Count)
        Assert.Equal({"1", "畅迪1号", "", "2", "药盒", "是"}, {items.Cells(1, 0).Text, items.Cells(1, 1).Text, items.Cells(1, 2).Text, items.Cells(2, 0).Text, items.Cells(2, 1).Text, items.Cells(2, 2).Text})
        ' An unknown order still returns a table, holding only the header row.
        Assert.Equal(1, CType(Functions.Execute("打印销售明细表", "M9"), C1.C1Preview.RenderTable).Rows.Count)
    End Sub
End Class

Partial Public Class BusinessFunctionsTests
    ''' <summary>Runs SQL on the U8 data source, a SQLite file of its own.</summary>
    Private Sub U8(ByVal ParamArray statements() As String)
        ' Registration hangs on the file's existence. Once u8.db is there, later calls in the same
        ' test do not register the name again.
        If Not IO.File.Exists(IO.Path.Combine(dir, "u8.db")) Then Connections.Add("用友数据源", IO.Path.Combine(dir, "u8.db"))
        ' Statements run one at a time, in the given order, so each create runs before the inserts
        ' that need it.
        For Each s As String In statements
            ' VB needs Call to invoke a method on a New expression used as a statement.
            Call New SQLCommand With {.ConnectionName = "用友数据源", .CommandText = s}.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' V1 exists locally under an old name and V2 is new. The first sync returns 1, the count of
    ''' added rows, and also rewrites V1's name. The second sync returns 0 and adds no duplicate,
    ''' leaving two rows.
    ''' </summary>
    <Fact>
    Public Sub U8MasterSyncAddsNewRowsUpdatesChangedOnesAndFindsNothingNewTheSecondTime()
        U8("create table Vendor (cVenCode text primary key, cVenName text, cVenAbbName text)",
           "insert into Vendor values ('V1', '甲公司', '甲'), ('V2', '乙公司', '乙')")
        Exec("create table lyg_yy_Vendor (id integer primary key, cVenCode text, cVenName text)",
             "insert into lyg_yy_Vendor (cVenCode, cVenName) values ('V1', '甲旧名')")
        Assert.Equal(1, Functions.Execute("自动同步供应商"))
        Assert.Equal("V1:甲公司|V2:乙公司", getScalar(DtSourceOne, "select group_concat(cVenCode || ':' || cVenName, '|') from (select * from lyg_yy_Vendor order by cVenCode)"))
        Assert.Equal(0, Functions.Execute("自动同步供应商"))
        Assert.Equal(2L, getScalar(DtSourceOne, "select count(*) from lyg_yy_Vendor"))
    End Sub

    ''' <summary>
    ''' The receipt header and its detail lines are copied into lyg_yy_RdRecord01 and
    ''' lyg_yy_RdRecords01. The 新 function leaves the existing R1 row alone and adds R2. The other
    ''' function adds nothing, so it returns 0, but it overwrites R1 with the source values.
    ''' </summary>
    <Fact>
    Public Sub ReceiptSyncsOldUpdatesEveryReceiptNewOnlyAddsTheMissingOnes()
        U8("create table RdRecord01 (ID integer primary key, cCode text, cBusType text)",
           "create table rdrecords01 (AutoID integer primary key, ID integer, cInvCode text, iQuantity real)",
           "insert into RdRecord01 values (1, 'R1', '普通采购'), (2, 'R2', '普通采购')",
           "insert into rdrecords01 values (10, 1, 'I1', 5), (11, 2, 'I2', 3)")
        Exec("create table lyg_yy_RdRecord01 (ID integer primary key, cCode text, cBusType text)",
             "create table lyg_yy_RdRecords01 (AutoID integer primary key, ID integer, cInvCode text, iQuantity real)",
             "insert into lyg_yy_RdRecord01 values (1, 'R1旧', '普通采购')")
        ' The 3 is the count this function returns for the run.
        Assert.Equal(3, Functions.Execute("自动同步入库单新"))
        Assert.Equal("R1旧|R2", getScalar(DtSourceOne, "select group_concat(cCode, '|') from (select * from lyg_yy_RdRecord01 order by ID)"))
        Assert.Equal(0, Functions.Execute("自动同步入库单"))
        Assert.Equal("R1|R2", getScalar(DtSourceOne, "select group_concat(cCode, '|') from (select * from lyg_yy_RdRecord01 order by ID)"))
        ' 5 + 3 = 8.0: each detail line is present once after both syncs.
        Assert.Equal(8.0, getScalar(DtSourceOne, "select sum(iQuantity) from lyg_yy_RdRecords01"))
    End Sub
End Class

Partial Public Class BusinessFunctionsTests
    ''' <summary>
    ''' YYWApiHost points at the test server, which knows the configured client and secret.
    ''' Confirming a prescription order twice gives 200 and then 400. Mall orders are a separate
    ''' set, so M1 is 404 for the prescription function and 200 for the mall one.
    ''' </summary>
    <Fact>
    Public Sub PharmacyReceiptsAndPointsReachItsApiSigned()
        Using yyw As New YywApi.YywServer
            yyw.AddClient(YYWClient, YYWSecret)
            YYWApiHost = yyw.Url
            yyw.Orders("Y1") = "待收货"
            yyw.MallOrders("M1") = "待收货"
            Assert.Equal(200, CInt(Functions.Execute("医易网确认收货", "Y1")("code")))
            Assert.Equal(400, CInt(Functions.Execute("医易网确认收货", "Y1")("code")))
            Assert.Equal(404, CInt(Functions.Execute("医易网确认收货", "M1")("code")))
            Assert.Equal(200, CInt(Functions.Execute("医易网确认商城收货", "M1")("code")))
            Assert.Equal("已收货", yyw.MallOrders("M1"))
            Dim points As New JObject From {{"doctorId", "D1"}, {"month", "202403"}, {"moneyBeforeCerti", "12.5"}}
            ' The points function returns JSON text to parse, while the receipt functions return
            ' an object that is indexed directly.
            Assert.Equal(200, CInt(JObject.Parse(Functions.Execute("医易网同步易积分", points))("code")))
            ' The string "12.5" arrives as the decimal 12.5, stored under doctorId and month
            ' joined by "|".
            Assert.Equal(12.5D, yyw.Points("D1|202403"))
            ' Only the secret changes, and 200 turns into 401, so the secret enters every request.
            YYWSecret = "wrong"
            Assert.Equal(401, CInt(JObject.Parse(Functions.Execute("医易网同步易积分", points))("code")))
        End Using
        YYWSecret = "YOUR_YYW_SECRET"
    End Sub
End Class

Partial Public Class BusinessFunctionsTests
    ''' <summary>
    ''' Both jobs queue runs on the Carte server in call order. The prescription job is sent the
    ''' year and month of the previous month, so a January run gets December of the year before. A
    ''' refused login surfaces as an exception, not as a code.
    ''' </summary>
    <Fact>
    Public Sub KettleJobsRunOnTheServerTheSettingNamesAndARefusalIsRaised()
        Using carte As New KettleCarte.CarteServer(KettleUser, KettlePassword)
            KettleHost = carte.Url
            Functions.Execute("从kettle同步医生信息")
            Functions.Execute("从kettle同步处方订单")
            Dim run As KeyValuePair(Of String, Dictionary(Of String, String)) = Nothing
            Assert.True(carte.Runs.TryDequeue(run))
            Assert.Equal("同步医生信息", run.Key)
            Assert.True(carte.Runs.TryDequeue(run))
            Dim last As Date = Now.AddMonths(-1)
            Assert.Equal({"同步处方订单", CStr(last.Year), CStr(last.Month)}, {run.Key, run.Value("year"), run.Value("month")})
            KettlePassword = "wrong"
            ' Restores the password before the server goes away.
            Assert.ThrowsAny(Of Exception)(Sub() Functions.Execute("从kettle同步医生信息"))
            KettlePassword = "YOUR_KETTLE_PASSWORD"
        End Using
    End Sub
End Class

Partial Public Class BusinessFunctionsTests
    ''' <summary>
    ''' Names are trimmed, so " 甲药房 " matches the storage already made and creates nothing. The
    ''' empty string and Nothing are skipped, which leaves exactly two storages.
    ''' </summary>
    <Fact>
    Public Sub StockPointIsMadeOncePerDistributorAndBlankNamesAreSkipped()
        Using jxc As New JxcApi.JxcServer
            jxcApiHost = jxc.Url
            ' The array is typed Object so that Nothing can be passed as a name.
            For Each name As Object In {"甲药房", " 甲药房 ", "", Nothing, "乙药房"}
                Functions.Execute("进销存通过三级分销创建库存点", name)
            Next
            Assert.Equal({"甲药房", "乙药房"}, jxc.Storages.Values)
        End Using
    End Sub

    ''' <summary>
    ''' Two servers are seeded alike: storage 1 with markets 10 and 11, and area 5 managed by E1.
    ''' The functions with the 畅皓 prefix use chJxcApiHost and the others use jxcApiHost, so a change
    ''' on one server never shows on the other.
    ''' </summary>
    <Fact>
    Public Sub MatchesAndManagersChangeInTheSystemTheFunctionNames()
        Using jxc As New JxcApi.JxcServer, ch As New JxcApi.JxcServer
            jxcApiHost = jxc.Url
            chJxcApiHost = ch.Url
            For Each s As JxcApi.JxcServer In {jxc, ch}
                s.Storages(1) = "甲药房"
                s.Markets(10) = New KeyValuePair(Of Integer, String)(1, "一院")
                s.Markets(11) = New KeyValuePair(Of Integer, String)(1, "二院")
                s.Areas(5) = "E1"
            Next
            ' Deleting market 10 on jxc leaves one hospital there, while ch still counts two.
            Functions.Execute("进销存删除市场匹配", 10)
            Assert.Equal("关联医院数:1", Functions.Execute("进销存检测库存关联医院数", 1))
            Assert.Equal("关联医院数:2", Functions.Execute("畅皓进销存检测库存关联医院数", 1))
            Functions.Execute("畅皓进销存删除市场匹配", 10)
            Functions.Execute("畅皓进销存删除市场匹配", 11)
            ' With no markets left the answer is "未关联医院". Storage 2 does not exist, and the answer
            ' is "库存点不存在".
            Assert.Equal({"未关联医院", "库存点不存在"}, {Functions.Execute("畅皓进销存检测库存关联医院数", 1), Functions.Execute("畅皓进销存检测库存关联医院数", 2)})
            Assert.Equal(200, CInt(JObject.Parse(Functions.Execute("进销存设置省市管理人员", "{""id"":""5"",""managerStaffId"":""E7""}"))("code")))
            ' A String() widens to the ParamArray's Object(), so it is passed as the argument
            ' array itself, the same as passing the one string. Area 6 is unknown, so the answer
            ' is 404 with a non-empty errmsg and ch's area 5 keeps E1.
            Dim refused As JObject = JObject.Parse(Functions.Execute("畅皓进销存设置省市管理人员", {"{""id"":""6"",""managerStaffId"":""E7""}"}))
            Assert.Equal({"E7", "E1"}, {jxc.Areas(5), ch.Areas(5)})
            Assert.Equal(404, CInt(refused("code")))
            Assert.False(String.IsNullOrEmpty(CStr(refused("errmsg"))))
        End Using
    End Sub
End Class
