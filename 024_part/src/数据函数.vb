Option Compare Text
Imports Foxtable

''' <summary>The application's data functions, called through Functions.Execute.</summary>
Public Module 数据函数

    ''' <summary>Runs the SELECT Args(1) on the data source named Args(0) and returns its rows as a temporary
    ''' table; Args(2), when given and True, makes that table editable.</summary>
    Public Function DataTableSQLSelect(ByVal ParamArray Args() As Object) As Object
        Dim cmd As New SQLCommand
        cmd.ConnectionName = CStr(Args(0))
        cmd.CommandText = CStr(Args(1))
        Return cmd.ExecuteReader(Args.Length > 2 AndAlso CBool(Args(2)))
    End Function

    ''' <summary>The select-list fragment that stands for "*验收人保管人*" in the SQL of a U8 purchase receipt
    ''' of the account Args(0): the receipt's keeper (保管人) as cDefine10 and its inspector (验收人) as
    ''' cDefine11, the header's custom items each account keeps them in.</summary>
    Public Function 用友入库单验收人保管人(ByVal ParamArray Args() As Object) As Object
        Return "rdrecord01.cDefine10 As cDefine10, rdrecord01.cDefine11 As cDefine11"
    End Function

    ''' <summary>A command on the data source whose SQL names its values @p0, @p1 ... in the order given.</summary>
    Friend Function 参数命令(ByVal source As String, ByVal sql As String, ByVal ParamArray values() As Object) As SQLCommand
        Dim cmd As New SQLCommand With {.ConnectionName = source, .CommandText = sql}
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.Add("@p" & i, values(i))
        Next
        Return cmd
    End Function

    ''' <summary>Runs the SELECT Args(0) on the application's data source and returns its rows as a temporary table.</summary>
    Public Function SQLExecuteReader(ByVal ParamArray Args() As Object) As Object
        Return 参数命令(DtSourceOne, CStr(Args(0))).ExecuteReader()
    End Function

    ''' <summary>As SQLExecuteReader, but the table is editable: AddNew and Save write back to the table read.</summary>
    Public Function SQLExecuteReaderTrue(ByVal ParamArray Args() As Object) As Object
        Return 参数命令(DtSourceOne, CStr(Args(0))).ExecuteReader(True)
    End Function

    ''' <summary>The first value of the query Args(1) on the data source named Args(0) (Nothing when no row).</summary>
    Public Function SQLGetValue(ByVal ParamArray Args() As Object) As Object
        Return 参数命令(CStr(Args(0)), CStr(Args(1))).ExecuteScalar()
    End Function

    ''' <summary>The history that addResourceRecord keeps for the resource Args(0): one line a change, newest first
    ''' ("time staffId content"); Args(1), when given, keeps that many lines. "" when the id is empty.</summary>
    Public Function 查询记录(ByVal ParamArray Args() As Object) As Object
        If CStr(Args(0) & "") = "" Then Return ""
        Dim dt As Foxtable.DataTable = 参数命令(DtSourceOne, "Select staffId, content, modifyTime From lyg_resourceRecord Where resourceId = @p0 Order By modifyTime Desc, id Desc", CInt(Args(0))).ExecuteReader()
        Dim rows = dt.DataRows.Take(If(Args.Length > 1, CInt(Args(1)), Integer.MaxValue))
        Return String.Join(vbCrLf, rows.Select(Function(r) Format(r("modifyTime"), "yyyy-MM-dd HH:mm") & " " & r("staffId") & " " & r("content")))
    End Function

    ''' <summary>The "|"-separated values of the field Args(0) in the shared lookup table lyg_common_list, in
    ''' their order there; Args(1), when given, keeps those of that category.</summary>
    Public Function 查询公共列表数据值(ByVal ParamArray Args() As Object) As Object
        Dim dt As Foxtable.DataTable = 参数命令(DtSourceOne, "Select value From lyg_common_list Where fieldName = @p0 And (@p1 Is Null Or category = @p1) Order By id", CStr(Args(0)), If(Args.Length > 1, Args(1), Nothing)).ExecuteReader()
        Return String.Join("|", dt.DataRows.Select(Function(r) CStr(r("value"))))
    End Function

    ''' <summary>The value of the system parameter Args(0) (lyg_system_param), "" when it is not set.</summary>
    Public Function 获取系统参数(ByVal ParamArray Args() As Object) As Object
        Return "" & 参数命令(DtSourceOne, "Select paramValue From lyg_system_param Where paramName = @p0", CStr(Args(0))).ExecuteScalar()
    End Function

    ''' <summary>Refreshes the members of the research project Args(0) (实验记录本_研发项目: id, 参与人员) from its participants
    ''' (实验记录本_研发项目_参与人员: projectId, 员工姓名, beDel): 参与人员 becomes the names of those not deleted,
    ''' joined by ",", also in the project's row when its table is loaded. Returns that text.</summary>
    Public Function 更新项目成员(ByVal ParamArray Args() As Object) As Object
        Dim members As Foxtable.DataTable = 参数命令(DtSourceOne, "Select 员工姓名 From {实验记录本_研发项目_参与人员} Where projectId = @p0 And beDel = 0", CInt(Args(0))).ExecuteReader()
        Dim names As String = String.Join(",", members.DataRows.Select(Function(r) CStr(r("员工姓名"))))
        参数命令(DtSourceOne, "Update {实验记录本_研发项目} Set 参与人员 = @p0 Where id = @p1", names, CInt(Args(0))).ExecuteNonQuery()
        If DataTables.Contains("实验记录本_研发项目") Then
            Dim project As Foxtable.DataRow = DataTables("实验记录本_研发项目").Find("id = " & CInt(Args(0)))
            If project IsNot Nothing Then
                project("参与人员") = names
                project.Save()
            End If
        End If
        Return names
    End Function
End Module
