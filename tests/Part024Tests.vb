Imports System.Reflection
Imports System.Windows.Forms
Imports Foxtable
Imports Xunit

''' <summary>024_part's helpers: a session whose data source 瓜道士数据源 is the session's SQLite file.</summary>
Public Class Part024Tests
    Implements IDisposable
    ''' <summary>
    ''' Captures the thread's culture when the instance is built, before the constructor replaces
    ''' it, so Dispose can put it back; xUnit builds a new instance for each test, so every test
    ''' starts and ends with the same culture.
    ''' </summary>
    Private ReadOnly culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    ''' <summary>The application runs in Chinese (e.g. two-digit years of old ID numbers parse as yy-MM-dd).</summary>
    Public Sub New()
        ' Set before any session state is created, so every test in the class parses and formats
        ' under zh-CN; the ID-card tests depend on it to turn the two-digit year of an old
        ' 15-digit number into a full year.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("zh-CN")
        ' Start gives the session's directory; the SQLite file data.db inside it is registered
        ' under DtSourceOne, so Exec and every SQL helper in these tests read and write the same
        ' file.
        Dim dir As String = Start()
        Connections.Add(DtSourceOne, IO.Path.Combine(dir, "data.db"))
        ' The user ID holds a single quote, so any helper that builds SQL text from _UserID must
        ' escape it; the permission and log tests look up and store this exact value.
        _UserID = "E'1"
        _UserName = "张三"
    End Sub

    ''' <summary>
    ''' xUnit calls this after each test; restoring the captured culture keeps zh-CN from leaking
    ''' into tests of other classes that run on the same thread.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub

    <Fact>
    Public Sub PinyinOverridesReplaceTheDefaultReadingAndTheSurnameOneOnlyFirst()
        ' Three overrides: one character has a surname reading and a different common reading, and
        ' a second character has one reading whose scope is all positions.
        Exec("create table lyg_pinyin (id integer primary key, chs text, eng text, appliedScope text)",
             "insert into lyg_pinyin (chs, eng, appliedScope) values ('单', 'shan', 'surname'), ('单', 'dan', 'common'), ('乐', 'yue', 'all')")
        ' With no override row for these characters, GetPY gives the default readings with a space
        ' between syllables.
        Assert.Equal("zhang san", GetPY("张三"))
        ' getpinyinnamenew uses the surname reading only at the first position: for the doubled
        ' character the first copy reads shan and the second dan, and after a different surname
        ' the same character reads dan.
        Assert.Equal({"shandanyue", "zhangdan"}, {getpinyinnamenew("单单乐"), getpinyinnamenew("张单")})
        ' getpinyinnew ignores the surname scope even at the first position, so the doubled
        ' character reads dan; with 1 as the second argument it returns only each syllable's first
        ' letter.
        Assert.Equal({"danzhangyue", "dzy"}, {getpinyinnew("单张乐"), getpinyinnew("单张乐", 1)})
    End Sub

    <Fact>
    Public Sub TextTurnsTraditionalAndBackToSimplified()
        Assert.Equal({"國語", "国语"}, {StrToTraditional("国语"), StrToSimplified("國語")})
    End Sub

    <Fact>
    Public Sub NumbersBecomeChineseText()
        ' Missing places inside the number are read as one 零; with a fractional part each decimal
        ' gets its unit, and an amount with no fraction ends with 整.
        Assert.Equal("壹仟零壹元壹角贰分", CUMoney("1001.12"))
        Assert.Equal("伍元整", CUMoney("5"))
        ' The integer part gets place units while the decimals after 点 are read digit by digit.
        Assert.Equal("伍万陆仟捌佰玖拾柒点壹贰伍", CUNumber("56897.125"))
        ' A single digit comes back as two characters, led by 零.
        Assert.Equal("零伍", CCNumber("5"))
        ' CUNUM and CLNUM read each digit without place units, the first with the uppercase
        ' financial numerals and the second with the ordinary ones.
        Assert.Equal("叁零伍", CUNUM(305))
        Assert.Equal("三零五", CLNUM(305))
        ' The position counts from the decimal point: 0 is the units digit, 1 tens, 2 hundreds and
        ' -1 the first decimal; for a three-digit integer part, position 3 gives the currency
        ' sign.
        Assert.Equal({"3"c, "￥"c, "4"c}, {GetDigit("123.45", 0), GetDigit("123.45", 3), GetDigit("123.45", -1)})
    End Sub

    <Fact>
    Public Sub ChineseNumberRulesForZerosGroupsAndOddInput()
        ' Trailing zeros after the point are kept, one 零 each, exactly as written.
        Assert.Equal("伍点零零", CUNumber("5.00"))
        Assert.Equal("壹拾贰亿叁仟肆佰伍拾陆万柒仟捌佰玖拾点零零零", CUNumber("1234567890.000"))
        ' A run of empty groups collapses to a single 零: a one followed by twelve digits, of which
        ' only the ten-thousands digit is set, reads as one 兆, one 零, then one 万.
        Assert.Equal("壹兆零壹万", CUNumber("1000000010000"))
        Assert.Equal("壹亿零伍拾", CUNumber("100000050"))
        Assert.Equal("零点零伍", CUNumber("0.05"))
        ' Zero reads as 零 and a non-numeric string gives an empty string rather than an exception.
        Assert.Equal({"零", ""}, {CUNumber("0"), CUNumber("abc")})
        ' For 10.5 the amount ends with 整 after the 角, and for 1.05 a 零 stands in for the missing
        ' 角; CCNumber hands non-numeric input back unchanged.
        Assert.Equal({"壹拾元伍角整", "壹元零伍分", "x"}, {CUMoney("10.5"), CUMoney("1.05"), CCNumber("x")})
        Assert.Null(CUMoney(Nothing))
        ' An empty string gives Nothing; a decimal position with no digit gives the character 0,
        ' while a position two places beyond the currency sign gives Nothing.
        Assert.Equal({Nothing, "0"c, Nothing}, {GetDigit("", 0), GetDigit("123", -3), GetDigit("123", 5)})
    End Sub

    <Fact>
    Public Sub DatesBecomeChineseText()
        ' CUDate writes a ten without the leading 壹 and does not pad the month or the day.
        Assert.Equal("贰零贰肆年叁月拾伍日", CUDate(#3/15/2024#))
        ' CLDate uses the ordinary numerals with ○ for a zero digit in the year.
        Assert.Equal("二○二四年三月十五日", CLDate(#3/15/2024#))
        ' CCDate pads a month or day below ten with a leading 零 and keeps 壹 before 拾, unlike
        ' CUDate.
        Assert.Equal("贰零贰肆年零叁月壹拾伍日", CCDate(#3/15/2024#))
        Assert.Equal("二○二四年十月二十日", CLDate(#10/20/2024#))
        Assert.Equal("贰零贰肆年拾贰月叁拾壹日", CUDate(#12/31/2024#))
        Assert.Equal({"贰零贰肆年壹拾月零伍日", "贰零贰肆年壹拾壹月贰拾日"}, {CCDate(#10/5/2024#), CCDate(#11/20/2024#)})
    End Sub

    <Fact>
    Public Sub AmountsBecomeEnglishWords()
        ' Each group of hundreds joins its tens with And, and the fraction is read as Cents.
        Assert.Equal("One Hundred And Twenty Three Dollars And Forty Five Cents", EUMoney("123.45"))
        ' A value of exactly one takes the singular Dollar or Cent; non-numeric input gives an
        ' empty string.
        Assert.Equal({"One Dollar", "One Cent", ""}, {EUMoney("1"), EUMoney("0.01"), EUMoney("abc")})
    End Sub

    <Fact>
    Public Sub EnglishNumbersReachSixteenDigitsAndRefuseMore()
        Assert.Equal("One Quadrillion Two Hundred And Thirty Four Trillion Five Hundred And Sixty Seven Billion Eight Hundred And Ninety Million One Hundred And Twenty Three Thousand Four Hundred And Fifty Six", EUNumber("1234567890123456"))
        ' An exact power of a thousand may leave trailing spaces from the empty lower groups,
        ' hence the Trim.
        Assert.Equal("One Quadrillion", EUNumber("1000000000000000").Trim())
        Dim result As String = Nothing
        ' A 17-digit number is refused with a message box, whose text is collected here, and the
        ' function returns an empty string instead of throwing.
        Assert.Equal({"EUNumber不能转换超过16个有效数字的整数！"}, MessageBoxes.Answer(Sub() result = EUNumber("12345678901234567")))
        Assert.Equal("", result)
    End Sub

    <Fact>
    Public Sub IdCardGivesBirthdayCheckDigitAndSex()
        ' An 18-digit number carries the birthday in its 7th to 14th characters, and a trailing X
        ' is accepted as the check character.
        Assert.Equal(#12/31/1949#, ReadBirthDay("11010519491231002X"))
        Assert.True(ValidPIN("11010519491231002X"))
        ' The 17th character decides the sex: 2 is even, so the holder is female.
        Assert.Equal("女", ReadSex("11010519491231002X"))
    End Sub

    <Fact>
    Public Sub IdCardRulesForOldNumbersFutureDatesAndBadInput()
        ' A 15-digit number holds a two-digit year; under zh-CN the year 49 reads as 1949, and the
        ' last digit, 3, is odd, so the holder is male.
        Assert.Equal(#12/31/1949#, ReadBirthDay("110105491231003"))
        Assert.Equal("男", ReadSex("110105491231003"))
        ' A birth year later than today is moved back one century, so the 2099 in the number is
        ' read as 1999.
        Assert.Equal(#1/1/1999#, ReadBirthDay("110105209901010012"))
        ' A month of 13 cannot be parsed and gives Date.MinValue, as does a number too short to
        ' hold a birthday.
        Assert.Equal({Date.MinValue, Date.MinValue}, {ReadBirthDay("110105194913310021"), ReadBirthDay("1101")})
        Assert.Equal({"", ""}, {ReadSex("110105194913310021"), ReadSex("")})
        ' Only the check character differs from the valid number above, so the check fails.
        Assert.False(ValidPIN("110105194912310021"))
        Assert.False(ValidPIN("11010519491231002"))
        ' Letters inside the body are not caught; the numeric conversion throws.
        Assert.Throws(Of InvalidCastException)(Function() ValidPIN("1101051949123100AX"))
    End Sub

    <Fact>
    Public Sub MiscConvertersAndCrypto()
        ' 0.75 becomes the reduced fraction 3/4, and 10 becomes 1010 in binary.
        Assert.Equal({"3/4", "1010"}, {Fract(0.75), DecToBin(10)})
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", MD5("abc", 32))
        ' The 16-character form is characters 9 to 24 of the 32-character lowercase hex digest.
        Assert.Equal("3cd24fb0d6963f7d", MD5("abc", 16))
        ' Punctuation such as ! and # is dropped; the CRLF, the following LF and the bracketed b
        ' come out as a single <br> followed by b.
        Assert.Equal({"abc", "a<br>b"}, {FilterText("a!b#c"), FilterText("a" & vbCrLf & vbLf & "<b>")})
        ' Only the full-width space goes: Option Compare Text must not make the ordinary space match it.
        Assert.Equal("abc d", FilterText("a!b#c　 d"))
        ' Decrypting with the same key must give back text mixing Chinese characters, a space and
        ' ASCII.
        Assert.Equal("密文 key", DecryptTest(EncryptTest("密文 key", "k3"), "k3"))
        ' Both conversions take eight in the morning of the epoch day as second zero, so ten
        ' seconds past it is 10, and 10 converts back.
        Assert.Equal({10, #1/1/1970 8:00:10 AM#}, {timeStamp(#1/1/1970 8:00:10 AM#), timeStampToDate(10)})
        ' The space, slash, ampersand and LF are escaped and the Chinese character becomes its
        ' three UTF-8 bytes, while the apostrophe is left as it is.
        Assert.Equal("it's%20a%2Fb%26%E4%B8%AD%0A", encodeURI("it's a/b&中" & vbLf))
    End Sub

    <Fact>
    Public Sub SqlHelpersRunOnTheNamedDataSource()
        Exec("create table 客户 (_Identify integer primary key, 名称 text, 数量 integer)",
             "insert into 客户 (名称, 数量) values ('甲', 3), ('O''Hara', 1), ('丙', 2)")
        ' The table name is trimmed before use, and the doubled quote in the insert stored a
        ' single one.
        Assert.Equal("O'Hara", FindText(DtSourceOne, " 客户 ", "名称", "数量 = 1"))
        Assert.Null(FindText(DtSourceOne, "客户", "名称", "数量 = 9"))
        ' Of the rows with a quantity above one, the one with the smallest 数量 (2) is returned.
        Assert.Equal("丙", FindTextOrder(DtSourceOne, "客户", "名称", "数量 > 1", "数量"))
        ' The count arrives as a Long, as SQLite returns it.
        Assert.Equal(3L, FindCount(DtSourceOne, "客户", "1 = 1"))
        ' Three rows at two per page need 2 pages.
        Assert.Equal(2, getPageSum(DtSourceOne, "客户", "1 = 1", 2))
        ' The first two matching rows in stored order are returned as a Foxtable DataTable.
        Assert.Equal({"甲", "丙"}, CType(FindTableNum(DtSourceOne, "客户", "名称", "数量 > 1", 2), Foxtable.DataTable).DataRows.Select(Function(r) CStr(r("名称"))))
        Assert.True(getExist(DtSourceOne, "客户", "名称 = '甲'"))
        Assert.False(getExist(DtSourceOne, "客户", "名称 = '丁'"))
        ' The condition matches no row, so the result is an empty table with the source's columns,
        ' ready for AddNew and Save.
        Dim t As Foxtable.DataTable = FindTableTrue(DtSourceOne, "客户", "*", "_Identify is null")
        t.AddNew()("名称") = "丁"
        t.Save()
        updateTable(DtSourceOne, "update 客户 set 数量 = 7 where 名称 = '丁'")
        ' zmUpdate sets the column to the SQL expression, so the 7 written just before becomes 8.
        zmUpdate(DtSourceOne, "客户", "数量", "数量 + 1", "名称 = '丁'")
        Assert.Equal(8L, getScalar(DtSourceOne, "select 数量 from 客户 where 名称 = '丁'"))
        Assert.Equal(1, FindTable(DtSourceOne, "客户", "*", "名称 = '丁'").DataRows.Count)
        Assert.Equal(Date.Today, GetDate().Date)
    End Sub

    <Fact>
    Public Sub GetDateOfAHostTypeSourceIsToday()
        ' DtSourceOne is registered again, now as the host's own connection type on the default
        ' connection's file.
        Connections.Add(DtSourceOne, Connections("").File, ConnectionTypeEnum.Foxtable)
        ' For this type the result is today's date with no time part, equal to Date.Today without
        ' .Date.
        Assert.Equal(Date.Today, GetDate())
    End Sub

    <Fact>
    Public Sub PermissionTestsReadTheCurrentUsersRecord()
        Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 角色 text, 授权 text, 权限 text)",
             "insert into 基础档案_员工 (员工编号, 授权, 权限) values ('E''1', '【财务】', '查看'), ('E2', '【人事】', '修改')")
        ' Sq looks for the key wrapped in 【】 in the 授权 of the row whose 员工编号 equals _UserID, quote
        ' included; Quanxian checks 权限 of that row. The second row belongs to another user, so its
        ' values are never seen.
        Assert.Equal({True, False, True, False}, {Sq("财务"), Sq("人事"), Quanxian("查看"), Quanxian("修改")})
        _UserID = "E3"
        ' A user with no row in the table gets False rather than an error.
        Assert.False(Sq("财务"))
    End Sub

    <Fact>
    Public Sub LogsWriteOneRowEachWithTheUser()
        Exec("create table V基础档案_操作日志 (_Identify integer primary key, 操作日期 datetime, 操作人姓名 text, 操作人工号 text, 操作分类 text, 操作类型 text, 操作内容 text)",
             "create table jwm_record (id integer primary key, 操作员姓名 text, 操作员工号 text, 操作时间 datetime, 操作内容 text)",
             "create table lyg_login_log (id integer primary key, type text, createTime text, staffId text, ip text, machineName text, result text, MACAddress text, deviceId text)",
             "create table lyg_common_resourceId_table (id integer primary key, tableName text, createTime datetime)",
             "create table lyg_resourceRecord (id integer primary key, staffId text, content text, resourceId integer, modifyTime datetime)")
        ' The content holds quotes, so the insert must escape them; the operator's name and number
        ' come from the session.
        V添加操作日志("人事", "修改", "改了'名字'")
        addrecord("登录")
        ' The result is checked below together with a fixed type value that the call writes into
        ' the type column.
        AddSysLog(Now, "E'1", "张三", "127.0.0.1", "pc", "成功", "00-11")
        Assert.Equal("张三|E'1|改了'名字'", getScalar(DtSourceOne, "select 操作人姓名 || '|' || 操作人工号 || '|' || 操作内容 from V基础档案_操作日志"))
        Assert.Equal("张三|E'1|登录", getScalar(DtSourceOne, "select 操作员姓名 || '|' || 操作员工号 || '|' || 操作内容 from jwm_record"))
        Assert.Equal("belrilin|E'1|成功", getScalar(DtSourceOne, "select type || '|' || staffId || '|' || result from lyg_login_log"))
        ' Each new table name gets the next id, 1 then 2, a quote in the name included.
        Assert.Equal({1, 2}, {getResourceId("合同"), getResourceId("O'Hara")})
        Assert.True(addResourceRecord(2, "改了"))
        Assert.True(addResourceRecordWithOperator(2, "审了", "E9"))
        Assert.True(addResourceRecord(2, " "))
        Assert.True(addResourceRecordWithOperator(2, Nothing, "E9"))
        ' The first record takes the session user as staff; the second keeps the operator passed
        ' in.
        Assert.Equal("E'1:改了,E9:审了", getScalar(DtSourceOne, "select group_concat(staffId || ':' || content) from lyg_resourceRecord where resourceId = 2"))
    End Sub

    ''' <summary>The next message the SMTP server received (mail sent asynchronously may take a moment).</summary>
    Private Shared Function Received(ByVal smtp As Smtp.SmtpServer) As Smtp.ReceivedMail
        Dim mail As Smtp.ReceivedMail = Nothing
        ' Waits up to ten seconds, so a mail that never arrives fails the test instead of hanging
        ' it.
        Assert.True(smtp.Messages.TryTake(mail, 10000))
        Return mail
    End Function

    <Fact>
    Public Sub MailReachesTheSmtpServerAndTheWeComNoticeItsService()
        Using smtp As New Smtp.SmtpServer, wecom As New WeCom.WeComServer
            mailHost = "127.0.0.1"
            ' sendMms sends from a fixed account through mailHost; the test expects an extra
            ' recipient that never appears in the message text, so it is passed only on the SMTP
            ' envelope.
            sendMms("Report", "boss@corp.example", "Body text")
            Dim mail As Smtp.ReceivedMail = Received(smtp)
            Assert.Equal({"mms@corp.example", mailAccount}, {mail.From, mail.Account})
            Assert.Equal({"boss@corp.example", "admin@corp.example"}, mail.Recipients)
            Assert.Contains("Subject: Report", mail.Data)
            Assert.Contains("Body text", mail.Data)
            Assert.DoesNotContain("admin@", mail.Data)
            sendsysmail("Sys", "a@corp.example", "x")
            sendLzhrBox("Lz", "b@corp.example", "y")
            ' Both mails are sent asynchronously and may arrive in either order, so they are
            ' sorted by sender before comparison.
            Dim both = {Received(smtp), Received(smtp)}.OrderBy(Function(m) m.From).ToArray()
            Assert.Equal({"admin@corp.example", "lzhr@corp.example"}, both.Select(Function(m) m.From))
            ' The system mail has today's date appended to its body after a line break.
            Assert.Contains("x" & vbCrLf & CStr(Date.Today), both(0).Data)
            ' The fake server must know the corp ID, secret and agent ID before the call can get a
            ' token; WXApiHost then points every API call at it.
            wecom.AddApp(WXCorpID, WXSecret_lyg, WXAgentID_lyg)
            WXApiHost = wecom.Url
            qyweixinReportAdmin("服务器告警")
            Dim sent As Newtonsoft.Json.Linq.JObject = Nothing
            Assert.True(wecom.Messages.TryDequeue(sent))
            ' The alert goes as a text message to one fixed user ID.
            Assert.Equal({"04375", "服务器告警"}, {CStr(sent("touser")), CStr(sent("text")("content"))})
        End Using
    End Sub

    <Fact>
    Public Sub MarketSummaryRowListsEachKindOfMarket()
        Exec("create table 基础档案_终端科室 (_Identify integer primary key, 市场负责员工编号 text, 市场类型 text, 标记 text, 简称 text, 科室名称 text)",
             "insert into 基础档案_终端科室 (市场负责员工编号, 市场类型, 标记, 简称, 科室名称) values ('5', '促销', '*', '甲院', '内科'), ('5', '促销', '', '乙院', '外科'), ('5', '待开发', '', '丙院', '儿科'), ('6', '兼管', '', '丁院', '眼科')",
             "create table 管理模块_市场安排一览表 (_Identify integer primary key, 促销市场 text, 兼管市场 text, 正在开发市场 text, 待开发市场 text)",
             "insert into 管理模块_市场安排一览表 (_Identify) values (5)")
        ' For staff 5 the row with _Identify 5 is rewritten: the marker is put before the 简称 and
        ' 科室名称 of each market, markets of one kind are joined with " | ", and a kind with no
        ' market becomes empty.
        V根据行号变更一览表(5)
        Assert.Equal("*甲院内科 | 乙院外科|||丙院儿科", getScalar(DtSourceOne, "select 促销市场 || '|' || 兼管市场 || '|' || 正在开发市场 || '|' || 待开发市场 from 管理模块_市场安排一览表"))
        ' Staff 6 has a market but no summary row, so no row is added and the count stays 1.
        V根据行号变更一览表(6)
        Assert.Equal(1L, getScalar(DtSourceOne, "select count(*) from 管理模块_市场安排一览表"))
    End Sub

    <Fact>
    Public Sub HRStatusCodesAndTextsMapBothWays()
        Assert.Equal({"已录入待沟通", "发送九型测试", "离职", "谈录用"}, {GetHRStatus(1), GetHRStatus(7), GetHRStatus(21), GetHRStatus(28)})
        ' For every code from 1 to 28 the text maps back to the same code.
        Assert.All(Enumerable.Range(1, 28), Sub(i) Assert.Equal(i, GetHRStatusID(GetHRStatus(i))))
        Assert.Null(GetHRStatus(29))
        ' A code past the list gives Nothing, and an unknown text gives 0.
        Assert.Equal(0, GetHRStatusID("未知"))
    End Sub

    <Fact>
    Public Sub AnnualLeaveGrowsWithTheYearsWorked()
        Dim y As Integer = Date.Today.Year
        ' Each call takes the date work started, the entry date and the year: 0 days in the year
        ' of entry, 5 under ten years worked, 10 from ten to nineteen years, and 15 at twenty
        ' years or more.
        Assert.Equal({0, 5, 10, 15}, {GetAnnualHoliday(New Date(y, 1, 1), New Date(y, 1, 1), y), GetAnnualHoliday(New Date(y - 5, 3, 1), New Date(y - 1, 3, 1), y), GetAnnualHoliday(New Date(y - 15, 3, 1), New Date(y - 15, 3, 1), y), GetAnnualHoliday(New Date(y - 30, 3, 1), New Date(y - 2, 3, 1), y)})
    End Sub

    <Fact>
    Public Sub AnnualLeaveRulesForBoundsEntryYearAndMixedRates()
        Dim y As Integer = Date.Today.Year
        Dim d = Function(year As Integer, dayOfYear As Integer) New Date(year, 1, 1).AddDays(dayOfYear - 1)
        ' A year more than one away from the current one, or a start date after the entry, gives
        ' -1.
        Assert.Equal({-1, -1, -1}, {GetAnnualHoliday(#1/1/2000#, #1/1/2000#, y + 2), GetAnnualHoliday(#1/1/2000#, #1/1/2000#, y - 2), GetAnnualHoliday(#1/2/2000#, #1/1/2000#, y)})
        ' year 1: from the anniversary or the later entry; 2-9 and 11-19 years: a share from the entry day
        Assert.Equal({Math.Floor(5 / 365 * (365 - 100)), Math.Floor(5 / 365 * (365 - 200))}, {GetAnnualHoliday(d(y - 1, 100), d(y - 1, 100), y), GetAnnualHoliday(d(y - 1, 100), d(y, 200), y)})
        ' With an entry on day 200 of this year, each rate is scaled to the remaining 165 days: 2,
        ' 4 and 6 days for 3, 12 and 25 years worked.
        Assert.Equal({Math.Floor(5 / 365 * (365 - 200)), Math.Floor(10 / 365 * (365 - 200)), Math.Floor(15 / 365 * (365 - 200))}, {GetAnnualHoliday(d(y - 3, 10), d(y, 200), y), GetAnnualHoliday(d(y - 12, 10), d(y, 200), y), GetAnnualHoliday(d(y - 25, 10), d(y, 200), y)})
        ' years 10 and 20: the lower rate until the anniversary, the higher after it
        Assert.Equal({Math.Floor(5 / 365 * 100 + 10 / 365 * 265), Math.Floor(10 / 365 * 100 + 15 / 365 * 265)}, {GetAnnualHoliday(d(y - 10, 100), d(y - 5, 100), y), GetAnnualHoliday(d(y - 20, 100), d(y - 5, 100), y)})
        ' With the entry on day 100 and the anniversary on day 200, only the 100 days between them
        ' count at 5: floor(1.37+4.52) = 5; with the entry after the anniversary, only 15/365*165
        ' counts, giving 6.
        Assert.Equal({Math.Floor(5 / 365 * 100 + 10 / 365 * 165), Math.Floor(15 / 365 * 165)}, {GetAnnualHoliday(d(y - 10, 200), d(y, 100), y), GetAnnualHoliday(d(y - 20, 100), d(y, 200), y)})
        ' Any four consecutive recent years hold a leap year, so a 29 February start date always
        ' exists, five to eight years back.
        Dim leap As Integer = Enumerable.Range(y - 8, 4).First(AddressOf Date.IsLeapYear)
        ' A start date on 29 February still gives the full 5 days.
        Assert.Equal(5, GetAnnualHoliday(New Date(leap, 2, 29), New Date(leap, 2, 29), y))
    End Sub

    <Fact>
    Public Sub WeeksStartOnSundayAndMonthsListTheirWeeks()
        ' Weeks start on Sunday: a Saturday early in January is still week 1 and the next day
        ' opens week 2; the result is a Double.
        Assert.Equal({1.0, 2.0, 35.0}, {getWeekFromDay(#1/5/2019#), getWeekFromDay(#1/6/2019#), getWeekFromDay(#8/25/2019#)})
        Assert.Equal("6,7,8,9", getWeekFromMonth(2019, 2))
    End Sub

    <Fact>
    Public Sub WeekRulesAcrossTheYearAndForBadMonthsOrYears()
        Assert.Equal({8, 8, 9}, {getMonthFromWeek(2019, 35), getMonthFromWeek(2019, getWeekFromDay(#8/31/2019#)), getMonthFromWeek(2019, getWeekFromDay(#9/1/2019#))})
        ' January lists weeks from 2, and December runs to week 53.
        Assert.Equal({"2,3,4,5", "49,50,51,52,53"}, {getWeekFromMonth(2019, 1), getWeekFromMonth(2019, 12)})
        ' For these inputs the function returns False instead of a list.
        Assert.Equal({False, False, False}, {getWeekFromMonth(2020, 1), getWeekFromMonth(2019, 13), getWeekFromMonth(2019, 0)})
        ' The same Saturday-to-Sunday break into week 2 holds in other years, wherever 1 January
        ' falls.
        Assert.Equal({1.0, 2.0, 1.0, 2.0}, {getWeekFromDay(#1/4/2025#), getWeekFromDay(#1/5/2025#), getWeekFromDay(#1/6/2024#), getWeekFromDay(#1/7/2024#)})
    End Sub

    <Fact>
    Public Sub ScriptingBridgeShowsTextAndOpensTheHospitalEditor()
        Exec("create table 医院 (_Identify integer primary key, 名称 text)", "insert into 医院 (名称) values ('甲院'), ('乙院')")
        Forms.Add("内勤模块_终端客户管理_医院编辑")
        ' Grid shows the 医院 rows under the name the helper looks up, so openhospital can move its
        ' current row.
        Dim hospitals As Table = Grid("基础档案_终端医院", "Select * From 医院")
        Assert.Equal({"来自网页"}, MessageBoxes.Answer(Sub() jsHelper.funcInFoxtable("来自网页")))
        ' The current row moves to the record whose _Identify is 2, and the editor form opens.
        jsHelper.openhospital(2)
        Assert.Equal("乙院", hospitals.Current("名称"))
        Assert.True(Forms("内勤模块_终端客户管理_医院编辑").Opened)
    End Sub
End Class

''' <summary>Opens the application once for its tests, as the host does after the sign-in.</summary>
Public Class OpenedApplication
    ''' <summary>
    ''' xUnit builds this fixture once for the test class and shares it, so every test sees the
    ''' application already opened for the first employee.
    ''' </summary>
    Public Sub New()
        Dim dir As String = Start()
        Connections.Add(DtSourceOne, IO.Path.Combine(dir, "data.db"))
        Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 角色 text, 授权 text)",
             "insert into 基础档案_员工 (员工编号, 员工姓名, 角色, 授权) values ('E001', '张三', '经理', '【劳资_日常工作】'), ('E002', '李四', '专员', '')")
        ' Opening runs the start code, which reads the signed-in employee's record into the
        ' session values.
        Host.OpenApplication("E001")
    End Sub
End Class

Public Class Part024ApplicationTests
    Implements IClassFixture(Of OpenedApplication)

    ''' <summary>
    ''' Calls a protected On... method by reflection with the exact type of e, to raise events that
    ''' have no public trigger; Invoke wraps any exception the method throws.
    ''' </summary>
    Private Shared Sub Raise(ByVal target As Object, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    <Fact>
    Public Sub TheStartSetsTheSignedInUsersSessionValues()
        Assert.Equal({"E001", "张三", "经理"}, {_UserID, _UserName, _UserRole})
        ' The employee's 授权 holds the key in 【】, so ZMQX returns True.
        Assert.True(Functions.Execute("ZMQX", "劳资_日常工作"))
    End Sub

    <Fact>
    Public Sub TabBarTrayIconAndMenuRunTheirHandlers()
        Dim tabs As C1.Win.C1Command.C1DockingTab = BaseMainForm.Controls("FormTab")
        For Each name As String In {"工资表", "考勤表"}
            ' Each form is opened and given a tab page of the same name.
            Forms.Add(name).Open()
            tabs.TabPages.Add(New C1.Win.C1Command.C1DockingTabPage With {.Text = name})
        Next
        tabs.SelectedIndex = 2
        ' Only the main page at index 0 cannot be closed, so the close button follows the selected
        ' tab.
        Assert.True(tabs.CanCloseTabs)
        tabs.SelectedIndex = 0
        Assert.False(tabs.CanCloseTabs)
        tabs.SelectedIndex = 1
        Dim r As Drawing.Rectangle = tabs.SelectedTab.TabBounds
        ' A double-click inside the selected tab's header closes the form named on it.
        Raise(tabs, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, r.X + 1, r.Y + 1, 0))
        Assert.False(Forms("工资表").Opened)
        ' Closing a tab page closes its form too.
        tabs.CloseTab(tabs.TabPages(2))
        Assert.Equal(3, tabs.TabPages.Count)
        Assert.False(Forms("考勤表").Opened)
        ' The first tray-menu item reports its own name in a message box.
        Assert.Equal({"你点击的是 : Menu1"}, MessageBoxes.Answer(Sub() cms.Items(0).PerformClick()))
        Dim visible As Boolean = BaseMainForm.Visible
        ' Double-clicking the tray icon flips the main form's visibility either way.
        Raise(nfi, "OnDoubleClick", EventArgs.Empty)
        Assert.NotEqual(visible, BaseMainForm.Visible)
    End Sub
End Class
