Imports Foxtable
Imports Xunit

''' <summary>024's common functions (data access, data sources, drop-downs, captions, permissions, names),
''' raised through Functions.Execute on a session whose 瓜道士数据源 is the session's SQLite file.</summary>
Public Class CommonFunctionsTests
    ''' <summary>
    ''' Folder returned by Start; data.db and the extra database files are created under it.
    ''' </summary>
    Private ReadOnly dir As String

    ''' <summary>
    ''' Each test starts as user E1 with the user name set and an empty 初始加载权限. The permission test
    ''' replaces that value part way through.
    ''' </summary>
    Public Sub New()
        dir = Start()
        Connections.Add(DtSourceOne, IO.Path.Combine(dir, "data.db"))
        _UserID = "E1"
        _UserName = "张三"
        _初始加载权限 = ""
    End Sub

    Private Shared Function Run(ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return Functions.Execute(name, args)
    End Function

    ''' <summary>
    ''' SQLExecuteReader returns rows in the query's order. SQLExecuteReaderTrue returns a table
    ''' that can take new rows and save them. 获取系统参数 returns "" for an unknown name.
    ''' </summary>
    <Fact>
    Public Sub DataAccessRunsOnTheApplicationsSourceAndReadsParameters()
        Exec("create table 客户 (_Identify integer primary key, 名称 text)", "insert into 客户 (名称) values ('甲'), ('乙')",
             "create table lyg_system_param (id integer primary key, paramName text, paramValue text)",
             "insert into lyg_system_param (paramName, paramValue) values ('员工大头照存储路径', 'D:\photos'), ('x''y', 'q')")
        Assert.Equal({"乙", "甲"}, CType(Run("SQLExecuteReader", "select 名称 from 客户 order by _Identify desc"), Foxtable.DataTable).DataRows.Select(Function(r) r("名称")))
        ' SQLite's count(*) comes back as a Long, hence 2L.
        Assert.Equal(2L, Functions.Execute("SQLExecuteReader", New Object() {"select count(*) as num from 客户"}).DataRows(0)("num"))
        ' An integer primary key is never NULL in SQLite, so this opens an empty table, which
        ' still lets AddNew and Save insert the third row.
        Dim t As Foxtable.DataTable = Run("SQLExecuteReaderTrue", "select * from 客户 where _Identify is null")
        t.AddNew()("名称") = "丙"
        t.Save()
        Assert.Equal(3L, Run("SQLGetValue", DtSourceOne, "select count(*) from 客户"))
        Assert.Equal({"D:\photos", "q", ""}, {Run("获取系统参数", "员工大头照存储路径"), Run("获取系统参数", "x'y"), Run("获取系统参数", "无")})
    End Sub

    ''' <summary>
    ''' Entries for one resource come back newest first, one "yyyy-MM-dd HH:mm staff content" line
    ''' each, joined by CRLF. The optional second argument caps the count. A blank or unknown
    ''' resource gives "".
    ''' </summary>
    <Fact>
    Public Sub RecordHistoryListsNewestFirstUpToTheLimit()
        Exec("create table lyg_resourceRecord (id integer primary key, staffId text, content text, resourceId integer, modifyTime datetime)",
             "insert into lyg_resourceRecord (staffId, content, resourceId, modifyTime) values ('E2', '新建', 7, '2024-03-01 09:00:00'), ('E3', '别的', 8, '2024-03-02 09:00:00')")
        ' The new entry is written under the current user, E1.
        addResourceRecord(7, "审核")
        Dim lines() As String = CStr(Run("查询记录", "7")).Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal(2, lines.Length)
        ' Only the end is compared, because the new entry is stamped with the current time.
        Assert.EndsWith(" E1 审核", lines(0))
        Assert.Equal("2024-03-01 09:00 E2 新建", lines(1))
        ' The id works as the string "7" or the integer 7. A limit of 1 returns just the newest
        ' line.
        Assert.Equal(lines(0), Run("查询记录", 7, 1))
        Assert.Equal({"", ""}, {Run("查询记录", ""), Run("查询记录", 9)})
    End Sub

    ''' <summary>
    ''' Values are joined by "|" in row order. Passing a category narrows the list, and omitting it
    ''' takes every category of the field. 获取公司区域 reads the category 公司区域 for the given name and
    ''' returns "" when there is no match.
    ''' </summary>
    <Fact>
    Public Sub LookupListsFilterByFieldAndCategory()
        Exec("create table lyg_common_list (id integer primary key, fieldName text, category text, value text)",
             "insert into lyg_common_list (fieldName, category, value) values ('status', 'office', '待处理'), ('status', 'officeProblem', '已解决'), ('status', 'office', '完成'), ('级别', null, 'A'), ('德清公司', '公司区域', '德清')")
        Assert.Equal("待处理|完成", Run("查询公共列表数据值", "status", "office"))
        Assert.Equal("待处理|已解决|完成", Run("查询公共列表数据值", "status"))
        Assert.Equal({"", "德清", ""}, {Run("查询公共列表数据值", "无"), Run("获取公司区域", "德清公司"), Run("获取公司区域", "上海公司")})
    End Sub

    ''' <summary>
    ''' Each 连接 function registers its name on the file mapped to the server it reads. Two of the
    ''' names share one server. Names are only added once, so a later mapping change leaves an
    ''' existing registration where it was.
    ''' </summary>
    <Fact>
    Public Sub DataSourcesRegisterOnceUnderTheirCallersNamesOnTheServersSetting()
        Dim files As New Dictionary(Of String, String)
        For Each server As String In {"dbin.example,3433", "10.0.1.45", "dbtest.example", "203.0.113.2", "172.31.1.5"}
            ' files.Count is read before the entry is added, giving 0.db through 4.db, one
            ' distinct file per server.
            files(server) = IO.Path.Combine(dir, files.Count & ".db")
            ConnectionCollection.Servers(server) = files(server)
        Next
        ' Servers lives on the class and is shared, so Finally removes these mappings even when an
        ' assertion fails.
        Try
            ' a name that another test registered already keeps its file
            Dim names() As String = {"精武门最高数据源", "用友数据源", "factory", "官网数据源", "黑匣子数据源", "OA数据源"}
            Dim expected = names.Zip({"dbin.example,3433", "10.0.1.45", "dbin.example,3433", "dbtest.example", "203.0.113.2", "172.31.1.5"}, Function(n, server) If(Connections.Contains(n), Connections(n).File, files(server))).ToArray()
            For Each f As String In {"连接精武门最高数据源", "连接用友数据库", "连接德清工厂数据源", "连接官网数据库", "连接黑匣子数据源", "连接OA数据库"}
                Run(f)
            Next
            Assert.Equal(expected, names.Select(Function(n) Connections(n).File))
            ' A fresh GUID gives an account name that is not yet registered.
            Dim account As String = "UFDATA_" & Guid.NewGuid().ToString("N")
            Run("连接用友数据源全部", account)
            ConnectionCollection.Servers("10.0.1.45") = IO.Path.Combine(dir, "other.db")
            Run("连接用友数据源全部", account)
            Assert.Equal(files("10.0.1.45"), Connections(account).File)
            Assert.Equal(1L, Run("SQLGetValue", account, "select 1"))

            ' the blackbox's captions are the blackbox database's
            For Each s As String In {"create table if not exists lyg_table_caption (id integer primary key, tableName text, fieldName text, caption text)", "insert into lyg_table_caption (tableName, fieldName, caption) values ('bbox_product_info', 'code', '编码')"}
                ' The caption row is written to the 黑匣子数据源 file, not to data.db.
                Call New SQLCommand With {.ConnectionName = "黑匣子数据源", .CommandText = s}.ExecuteNonQuery()
            Next
            Exec("create table 产品 (code text, name text)")
            Dim bbox As Table = Grid("黑匣子_Table1", "Select * From 产品")
            ' The second argument is the caption table name. code picks up its caption and name,
            ' which has no row, keeps its field name.
            Run("黑匣子表头中文化函数", bbox.Name, "bbox_product_info")
            Assert.Equal({"编码", "name"}, bbox.Header)
        Finally
            For Each server As String In files.Keys
                ConnectionCollection.Servers.Remove(server)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Years run from the start year to the current year, joined by "|". A start of this year gives
    ''' a single year and a future start gives "". 返回当前薪资年月 returns the first day of the current
    ''' month.
    ''' </summary>
    <Fact>
    Public Sub YearListRunsFromTheStartToThisYear()
        Dim y As Integer = Date.Today.Year
        Assert.Equal((y - 2) & "|" & (y - 1) & "|" & y, Run("获取下拉有效年", y - 2))
        ' An explicit Object() is passed through as the argument array, so y + 1 arrives as the
        ' only argument.
        Assert.Equal({CStr(y), ""}, {Run("获取下拉有效年", y), Run("获取下拉有效年", New Object() {y + 1})})
        Assert.Equal(New Date(y, Date.Today.Month, 1), Run("返回当前薪资年月"))
    End Sub

    ''' <summary>
    ''' Weekdays are counted with both ends included. February 2024 starts on a Thursday, so 28 days
    ''' give 20 weekdays and the 29th, also a Thursday, makes 21. A Saturday to Sunday span gives 0,
    ''' one Monday gives 1, and a start after the end gives 0.
    ''' </summary>
    <Fact>
    Public Sub WorkingDaysCountMondayToFridayBothEndsIncluded()
        Assert.Equal(21, Run("工作日天数计算", #2/1/2024#, #2/29/2024#))
        Assert.Equal({0, 1, 0}, {Run("工作日天数计算", #3/2/2024#, #3/3/2024#), Run("工作日天数计算", #3/4/2024#, #3/4/2024#), Run("工作日天数计算", #3/5/2024#, #3/4/2024#)})
    End Sub

    ''' <summary>
    ''' The functions add child nodes under the node whose Name is the parent code. A child's code
    ''' is two characters longer and begins with the parent's. Its text is the last two characters
    ''' and the name, plus the leader in parentheses when one is set. The children come back in code
    ''' order even though 0101 was inserted after 0102.
    ''' </summary>
    <Fact>
    Public Sub TreesAddEachLevelUnderItsParentsCode()
        Exec("create table 基础档案_组织架构 (_Identify integer primary key, 部门代码 text, 部门名称 text, 负责人 text, 负责人工号 text, 部门分组 text, 职员身份 text)",
             "insert into 基础档案_组织架构 (部门代码, 部门名称, 负责人, 负责人工号) values ('01', '销售', '王总', 'E9'), ('0102', '华东', '', ''), ('0101', '华北', '李经理', 'E8'), ('010101', '北京', null, null), ('02', '行政', '', ''), ('0201', '人事', '', ''), (null, '无', '', '')",
             "create table 内部表_行政区域 (_Identify integer primary key, 地区编码 text, 地区名称 text)",
             "insert into 内部表_行政区域 (地区编码, 地区名称) values ('33', '浙江'), ('3305', '湖州'), ('330521', '德清'), ('3401', '合肥')")
        Dim org As New Windows.Forms.TreeNode("01 销售") With {.Name = "01"}
        Run("组织架构目录树", org, Grid("基础档案_组织架构", "Select * From 基础档案_组织架构").DataTable)
        Assert.Equal({"01 华北(李经理)", "02 华东"}, org.Nodes.Cast(Of Windows.Forms.TreeNode).Select(Function(n) n.Text))
        Assert.Equal({"0101", "0102"}, org.Nodes.Cast(Of Windows.Forms.TreeNode).Select(Function(n) n.Name))
        ' The third level is added under its own parent. A null leader adds no parentheses.
        Assert.Equal("01 北京", org.Nodes(0).Nodes.Cast(Of Windows.Forms.TreeNode).Single().Text)
        Dim region As New Windows.Forms.TreeNode("33 浙江") With {.Name = "33"}
        Run("行政区域目录树", region, Grid("内部表_行政区域", "Select * From 内部表_行政区域").DataTable)
        ' 3401 does not begin with 33 and 02 does not begin with 01, so neither appears. The row
        ' with a null code is never placed.
        Assert.Equal("05 湖州", region.Nodes.Cast(Of Windows.Forms.TreeNode).Single().Text)
        Assert.Equal("21 德清", region.Nodes(0).Nodes(0).Text)
    End Sub

    ''' <summary>
    ''' An unknown department gives four empty strings. The chain array starts with the leader the
    ''' staff member reports to, then the department path joined by "\", then one leader name and
    ''' number pair per level from the top down, with empty pairs for levels the department does not
    ''' reach.
    ''' </summary>
    <Fact>
    Public Sub PeopleInfoComesFromTheDepartmentAndItsChain()
        Exec("create table 基础档案_组织架构 (_Identify integer primary key, 部门代码 text, 部门名称 text, 负责人 text, 负责人工号 text, 部门分组 text, 职员身份 text)",
             "insert into 基础档案_组织架构 (部门代码, 部门名称, 负责人, 负责人工号, 部门分组, 职员身份) values ('01', '销售部', '王总', 'E9', '销售', '销售'), ('0101', '华东', '李经理', 'E8', '销售', '销售'), ('010101', '上海', '赵区', 'E7', '销售一组', '销售'), ('02', '行政', '', '', '行政', '非销售')")
        Assert.Equal({"销售", "上海", "销售一组", ""}, Run("PeopleInfoDirectFromDep", "010101"))
        Assert.Equal({"", "", "", ""}, Run("PeopleInfoDirectFromDep", "09"))
        Dim chain() As String = Run("PeopleInfoUndirectFromDep", "010101", "E5")
        Assert.Equal({"赵区", "E7", "销售部\华东\上海", "王总", "E9", "李经理", "E8", "赵区", "E7", "", "", "", ""}, chain.Take(13))
        ' the department's own leader reports to the leader above
        Assert.Equal({"李经理", "E8"}, CType(Run("PeopleInfoUndirectFromDep", "010101", "E7"), String()).Take(2))
        ' A department without a leader leaves the first pair empty, and the path is just its own
        ' name.
        Assert.Equal({"", "", "行政"}, CType(Run("PeopleInfoUndirectFromDep", "02", "E5"), String()).Take(3))
    End Sub

    ''' <summary>
    ''' A caption row applies when its tableName matches the key, and a null tableName matches any
    ''' key. The empty-string row supplies a caption only where no matching row does. Without a
    ''' second argument the key is the table's name; with one, that name takes its place.
    ''' </summary>
    <Fact>
    Public Sub CaptionsOfTheTableOverrideSharedOnesAndAnotherTablesDoNotApply()
        Exec("create table lyg_table_caption (id integer primary key, tableName text, fieldName text, caption text)",
             "insert into lyg_table_caption (tableName, fieldName, caption) values ('工资_Table1', 'staffId', '工号'), (null, 'staffName', '姓名'), ('', 'staffId', '编号'), ('其他', 'amount', '别的'), ('工资视图', 'amount', '金额')",
             "create table 工资 (staffId text, staffName text, amount real)")
        Dim t As Table = Grid("工资_Table1", "Select * From 工资")
        Run("表头中文化函数", t.Name)
        ' staffId takes 工号 over the empty-string row's 编号, and amount has no row for this table.
        Assert.Equal({"工号", "姓名", "amount"}, t.Header)
        Run("表头中文化函数", t.Name, "工资视图")
        Assert.Equal({"编号", "姓名", "金额"}, t.Header)
    End Sub

    ''' <summary>
    ''' The current user E1 may change the password of an account where E1 is the manager or the
    ''' main manager. The main-manager right holds where E1 is the main manager or none is set. Id 4
    ''' has no row and gets False from both.
    ''' </summary>
    <Fact>
    Public Sub AccountPermissionsFollowTheAccountsManagers()
        Exec("create table lyg_account (id integer primary key, accountManagerId text, accountMainManagerId text)",
             "insert into lyg_account (id, accountManagerId, accountMainManagerId) values (1, 'E1', 'E2'), (2, 'E3', 'E1'), (3, 'E3', null)")
        Grid("账号管理_Table1", "Select * From lyg_account")
        Assert.Equal({True, True, False, False}, {1, 2, 3, 4}.Select(Function(id) CBool(Run("是否有修改密码权限", id))))
        Assert.Equal({False, True, True, False}, {1, 2, 3, 4}.Select(Function(id) CBool(Run("是否有修改总管理人权限", id))))
    End Sub

    ''' <summary>
    ''' Results for E1 with no loaded permissions come first, then for E2 with permission tags
    ''' loaded. Those tags give E2 the market edit right on both rows and a contract right only for
    ''' the matching identity and company. 获取动态数据权限 returns the user's conditions for one domain,
    ''' each wrapped in parentheses.
    ''' </summary>
    <Fact>
    Public Sub UserPermissionsHeldAndNotHeld()
        Exec("create table 基础档案_终端科室 (_Identify integer primary key, 市场负责员工编号 text)", "insert into 基础档案_终端科室 (市场负责员工编号) values ('E1'), ('E2')",
             "create table lyg_fa_cards (id integer primary key, sKeeperStaffId text)", "insert into lyg_fa_cards (sKeeperStaffId) values ('E2')",
             "create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 授权 text, 上级编号 text, 职员身份 text, 雇佣状态 text)",
             "insert into 基础档案_员工 (员工编号, 员工姓名, 授权, 上级编号, 职员身份, 雇佣状态) values ('E1', '张三', '【考勤专员德清】', 'E9', '非销售', '在职'), ('E2', '李四', '【考勤专员德清】【合同】', 'E1', '销售', '在职'), ('E3', '王五', '【考勤专员上海】', 'E2', '非销售', '在职'), ('E4', '赵六', '', 'E1', '非销售', '离职')",
             "create table lyg_data_permission (id integer primary key, staffId text, domain text, condition text)",
             "insert into lyg_data_permission (staffId, domain, condition) values ('E1', '薪资', 'a.belongedCompany = ''甲'''), ('E1', '考勤', 'x = 1'), ('E2', '薪资', 'y = 2')")
        Assert.Equal({True, False}, {Run("判断是否有市场编辑权限", 1), Run("判断是否有市场编辑权限", 2)})
        Assert.False(Run("是否固定资产保管人"))
        Assert.False(Run("是否非销考勤主管"))
        Assert.False(Run("判断是否有合同查看权限", "销售", "甲公司"))
        Assert.Equal({"(a.belongedCompany = '甲')"}, Run("获取动态数据权限", "薪资"))
        _UserID = "E2"
        _初始加载权限 = "【销售协调_市场_市场管理_编辑】【劳资_劳动合同_销售_甲公司】"
        Assert.Equal({True, True}, {Run("判断是否有市场编辑权限", 1), Run("判断是否有市场编辑权限", 2)})
        Assert.True(Run("是否固定资产保管人"))
        Assert.True(Run("是否非销考勤主管"))
        Assert.Equal({True, False}, {Run("判断是否有合同查看权限", "销售", "甲公司"), Run("判断是否有合同查看权限", "非销售", "甲公司")})
        ' The brackets are optional, names come back joined by commas, and the partial tag 考勤
        ' matches no one.
        Assert.Equal({"张三,李四", "王五", ""}, {Run("查询全部授权人员", "【考勤专员德清】"), Run("查询全部授权人员", "考勤专员上海"), Run("查询全部授权人员", "考勤")})
        ' The third case shows that an empty company name counts as special.
        Assert.Equal({True, False, True}, {Run("是否特殊公司人员", "嘉华医药"), Run("是否特殊公司人员", "valmefen上海"), Run("是否特殊公司人员", "")})
    End Sub

    ''' <summary>
    ''' Double-clicking a caption opens the form registered under it and returns True, and an
    ''' unknown caption returns False. Usage rows record the current user's id and name. The
    ''' workbench keeps one row per user and resource.
    ''' </summary>
    <Fact>
    Public Sub NavigationOpensTheModuleAndRecordsItsUseAndTheWorkbenchOnce()
        Exec("create table lyg_module_usage_record (id integer primary key, staffId text, staffName text, moduleName text, useTime datetime)",
             "create table lyg_workTable (id integer primary key, resumeId integer, staffId text, createTime datetime)")
        ' hrnew is registered on the same data.db, so both names reach the tables made above.
        Connections.Add("hrnew", IO.Path.Combine(dir, "data.db"))
        Forms.Add("薪资模块_薪资管理", "薪资管理")
        Assert.True(Run("主窗口双击", New Object() {"薪资管理"}))
        Assert.True(Forms("薪资模块_薪资管理").Opened)
        Assert.False(Run("主窗口双击", "无此模块"))
        Run("记录模块使用记录", New Object() {"薪资管理"})
        Assert.Equal("E1|张三|薪资管理", getScalar(DtSourceOne, "select staffId || '|' || staffName || '|' || moduleName from lyg_module_usage_record"))
        Assert.Equal({True, False}, {Run("添加到我的工作台", 5), Run("添加到我的工作台", "5")})
        _UserID = "E2"
        Assert.True(Run("添加到我的工作台", 5))
        Assert.Equal("E1:5,E2:5", getScalar(DtSourceOne, "select group_concat(staffId || ':' || resumeId) from lyg_workTable"))
    End Sub

    ''' <summary>
    ''' Spaces are removed between Chinese characters, including the full-width space. The dot
    ''' variant becomes "·" with its spaces dropped. Runs of spaces in English collapse to one, and
    ''' Nothing gives "". The check accepts Chinese, Chinese parts joined by "·", and capitalised
    ''' English words. It rejects digits, a leading dot, a lowercase word, and Chinese mixed with
    ''' English.
    ''' </summary>
    <Fact>
    Public Sub NamesAreTrimmedAndMustBeChineseOrCapitalisedEnglish()
        Assert.Equal({"张三", "阿依·古丽", "John Smith", ""}, {Run("姓名预处理", " 张 三　"), Run("姓名预处理", "阿依 • 古丽"), Run("姓名预处理", "  John   Smith "), Run("姓名预处理", New Object() {Nothing})})
        Assert.Equal({True, True, True}, {Run("姓名合规性校验", "张三"), Run("姓名合规性校验", "阿依·古丽"), Run("姓名合规性校验", "John Smith")})
        Assert.Equal({False, False, False, False}, {Run("姓名合规性校验", "张3"), Run("姓名合规性校验", "·古丽"), Run("姓名合规性校验", "john Smith"), Run("姓名合规性校验", "张三 Li")})
    End Sub
End Class
