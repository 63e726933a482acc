Option Compare Text
Imports Foxtable

''' <summary>The application's drop-down, tree, period and caption functions, called through Functions.Execute.</summary>
Public Module 列表函数

    ''' <summary>The "|"-separated years from Args(0) up to the current year, for a year drop-down.</summary>
    Public Function 获取下拉有效年(ByVal ParamArray Args() As Object) As Object
        Dim first As Integer = CInt(Args(0))
        Return String.Join("|", Enumerable.Range(first, Math.Max(0, Date.Today.Year - first + 1)))
    End Function

    ''' <summary>The current payroll period: the first day of the month of the data source's date.</summary>
    Public Function 返回当前薪资年月(ByVal ParamArray Args() As Object) As Object
        Dim today As Date = GetDate()
        Return New Date(today.Year, today.Month, 1)
    End Function

    ''' <summary>The number of working days (Monday to Friday) from Args(0) to Args(1), both included.</summary>
    Public Function 工作日天数计算(ByVal ParamArray Args() As Object) As Object
        Dim days As Integer = 0
        Dim d As Date = CDate(Args(0)).Date
        Do While d <= CDate(Args(1)).Date
            If d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday Then days += 1
            d = d.AddDays(1)
        Loop
        Return days
    End Function

    ''' <summary>Adds under the tree node the rows of the table whose code column extends the node's code (its name)
    ''' by two characters, as "last two characters name[(leader)]", each with its own children.</summary>
    Private Sub 添加子节点(ByVal node As Object, ByVal dt As Foxtable.DataTable, ByVal codeCol As String, ByVal nameCol As String, ByVal leaderCol As String)
        Dim code As String = node.Name
        For Each r As Foxtable.DataRow In dt.DataRows.Where(Function(x) CStr(x(codeCol)).Length = code.Length + 2 AndAlso CStr(x(codeCol)).StartsWith(code)).OrderBy(Function(x) CStr(x(codeCol)), StringComparer.Ordinal)
            Dim child As String = r(codeCol)
            Dim text As String = child.Substring(code.Length) & " " & r(nameCol)
            If leaderCol IsNot Nothing AndAlso r(leaderCol) > "" Then text &= "(" & r(leaderCol) & ")"
            添加子节点(node.Nodes.Add(child, text), dt, codeCol, nameCol, leaderCol)
        Next
    End Sub

    ''' <summary>Adds the departments of the org table Args(1) under the node Args(0) (named by its 部门代码), level by level.</summary>
    Public Function 组织架构目录树(ByVal ParamArray Args() As Object) As Object
        添加子节点(Args(0), Args(1), "部门代码", "部门名称", "负责人")
        Return Nothing
    End Function

    ''' <summary>Adds the regions of the table Args(1) under the node Args(0) (named by its 地区编码), level by level.</summary>
    Public Function 行政区域目录树(ByVal ParamArray Args() As Object) As Object
        添加子节点(Args(0), Args(1), "地区编码", "地区名称", Nothing)
        Return Nothing
    End Function

    ''' <summary>The department Args(0)'s staff identity, name and group (基础档案_组织架构), "" each when it is not there.</summary>
    Public Function PeopleInfoDirectFromDep(ByVal ParamArray Args() As Object) As Object
        Dim dt As Foxtable.DataTable = 参数命令(DtSourceOne, "Select 职员身份, 部门名称, 部门分组 From 基础档案_组织架构 Where 部门代码 = @p0", CStr(Args(0) & "")).ExecuteReader()
        If dt.DataRows.Count = 0 Then Return New String() {"", "", "", ""}
        Dim r As Foxtable.DataRow = dt.DataRows(0)
        Return New String() {r("职员身份"), r("部门名称"), r("部门分组"), ""}
    End Function

    ''' <summary>The reporting chain of the staff Args(1) in the department Args(0): (0, 1) the superior's name and
    ''' number, the leader of the nearest department up the chain who is not the staff; (2) the department path
    ''' "a\b\c"; then the leader's name and number of each level 1 to 5 (销售总监, 销售经理, 区域经理, 销售组长, 协调代表).</summary>
    Public Function PeopleInfoUndirectFromDep(ByVal ParamArray Args() As Object) As Object
        Dim code As String = CStr(Args(0) & ""), staffId As String = CStr(Args(1) & "")
        Dim result(13) As String
        For i As Integer = 0 To 13
            result(i) = ""
        Next
        Dim prefixes As New List(Of Object)
        For n As Integer = 2 To code.Length Step 2
            prefixes.Add(code.Substring(0, n))
        Next
        If prefixes.Count = 0 Then Return result
        Dim sql As String = "Select 部门代码, 部门名称, 负责人, 负责人工号 From 基础档案_组织架构 Where 部门代码 In (" & String.Join(",", Enumerable.Range(0, prefixes.Count).Select(Function(i) "@p" & i)) & ")"
        Dim chain = 参数命令(DtSourceOne, sql, prefixes.ToArray()).ExecuteReader().DataRows.OrderBy(Function(r) CStr(r("部门代码")).Length).ToList()
        result(2) = String.Join("\", chain.Select(Function(r) CStr(r("部门名称"))))
        For Each r As Foxtable.DataRow In chain
            Dim level As Integer = CStr(r("部门代码")).Length \ 2
            If level <= 5 Then
                result(2 * level + 1) = r("负责人")
                result(2 * level + 2) = r("负责人工号")
            End If
            If CStr(r("负责人工号")) > "" AndAlso CStr(r("负责人工号")) <> staffId Then
                result(0) = r("负责人")
                result(1) = r("负责人工号")
            End If
        Next
        Return result
    End Function

    ''' <summary>The region of the company Args(0): the first value of the field in lyg_common_list under category "公司区域".</summary>
    Public Function 获取公司区域(ByVal ParamArray Args() As Object) As Object
        Return CStr(查询公共列表数据值(Args(0), "公司区域")).Split("|"c)(0)
    End Function

    ''' <summary>Sets the captions of the grid's columns from the caption table lyg_table_caption of the data source:
    ''' the table's own rows first, then those with no table name (captions shared by all tables); rebuilds the header.</summary>
    Private Sub 设置表头(ByVal gridName As String, ByVal source As String, ByVal captionTable As String)
        Dim grid As Foxtable.Table = Tables(gridName)
        Dim dt As Foxtable.DataTable = 参数命令(source, "Select tableName, fieldName, caption From lyg_table_caption Where tableName = @p0 Or tableName Is Null Or tableName = ''", captionTable).ExecuteReader()
        For Each r As Foxtable.DataRow In dt.DataRows.OrderBy(Function(x) If(CStr(x("tableName")) = "", 0, 1))
            If grid.Cols.Contains(r("fieldName")) Then grid.Cols(r("fieldName")).Caption = r("caption")
        Next
        grid.DataTable.BuildHeader()
    End Sub

    ''' <summary>Gives the grid table Args(0) the Chinese captions kept for it, or for the table Args(1) when given.</summary>
    Public Function 表头中文化函数(ByVal ParamArray Args() As Object) As Object
        设置表头(CStr(Args(0)), DtSourceOne, CStr(If(Args.Length > 1, Args(1), Args(0))))
        Return Nothing
    End Function

    ''' <summary>Gives the grid table Args(0), filled from the blackbox table Args(1), the captions the blackbox
    ''' database keeps for that table.</summary>
    Public Function 黑匣子表头中文化函数(ByVal ParamArray Args() As Object) As Object
        设置表头(CStr(Args(0)), "黑匣子数据源", CStr(Args(1)))
        Return Nothing
    End Function
End Module
