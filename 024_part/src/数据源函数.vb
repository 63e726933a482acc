Option Compare Text
Imports Foxtable

''' <summary>The application's data-source functions, called through Functions.Execute: each registers an outside
''' data source under the name its callers then fill from, with the connection string of the globals, once a session.</summary>
Public Module 数据源函数
    '嘉华追溯系统数据库(中号、大号与批号的追溯码)
    Public 嘉华数据源 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=YOUR_USER;Initial Catalog=E9_Track;Data Source=jiahua.corp.example"
    '追溯码(电子监管码)数据库
    Public 追溯码数据源 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=YOUR_USER;Initial Catalog=TraceCode;Data Source=tracecode.corp.example"

    ''' <summary>Registers the data source unless a source of that name is there already.</summary>
    Private Function 注册数据源(ByVal name As String, ByVal connectionString As String) As Object
        If Not Connections.Contains(name) Then Connections.Add(name, connectionString)
        Return Nothing
    End Function

    ''' <summary>Registers 精武门最高数据源 (the CRM database with full rights).</summary>
    Public Function 连接精武门最高数据源(ByVal ParamArray Args() As Object) As Object
        Return 注册数据源("精武门最高数据源", 精武门最高数据源)
    End Function

    ''' <summary>Registers 用友数据源 (the U8 account 001).</summary>
    Public Function 连接用友数据库(ByVal ParamArray Args() As Object) As Object
        Return 注册数据源("用友数据源", 用友数据源)
    End Function

    ''' <summary>Registers the U8 account database Args(0) under its own name.</summary>
    Public Function 连接用友数据源全部(ByVal ParamArray Args() As Object) As Object
        Return 注册数据源(CStr(Args(0)), 用友数据源全部.Replace("*数据库名称*", CStr(Args(0))))
    End Function

    ''' <summary>Registers the 德清 smart-factory database as "factory", the name its forms fill from.</summary>
    Public Function 连接德清工厂数据源(ByVal ParamArray Args() As Object) As Object
        Return 注册数据源("factory", 德清智慧工厂数据源)
    End Function

    ''' <summary>Registers 官网数据源 (the website's recruitment database).</summary>
    Public Function 连接官网数据库(ByVal ParamArray Args() As Object) As Object
        Return 注册数据源("官网数据源", 官网数据源)
    End Function

    ''' <summary>Registers 黑匣子数据源 (the blackbox database).</summary>
    Public Function 连接黑匣子数据源(ByVal ParamArray Args() As Object) As Object
        Return 注册数据源("黑匣子数据源", 黑匣子数据源)
    End Function

    ''' <summary>Registers OA数据源 (the OA system's database, read only).</summary>
    Public Function 连接OA数据库(ByVal ParamArray Args() As Object) As Object
        Return 注册数据源("OA数据源", OA数据源)
    End Function

    ''' <summary>Registers 嘉华数据源 (the 嘉华 traceability system, E9_Track), whose codes SQLGetValue looks up.</summary>
    Public Function 连接嘉华数据源(ByVal ParamArray Args() As Object) As Object
        Return 注册数据源("嘉华数据源", 嘉华数据源)
    End Function

    ''' <summary>Registers the traceability-code database as "电子监管码", the name its forms query through
    ''' DataTableSQLSelect.</summary>
    Public Function 连接追溯码数据源(ByVal ParamArray Args() As Object) As Object
        Return 注册数据源("电子监管码", 追溯码数据源)
    End Function
End Module
