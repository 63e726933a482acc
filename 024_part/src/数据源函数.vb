Option Compare Text
Imports Foxtable

''' <summary>The application's data-source functions, called through Functions.Execute: each registers an outside
''' data source under the name its callers then fill from, with the connection string of the globals, once a session.</summary>
Public Module 数据源函数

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
End Module
