Option Compare Text
Imports Foxtable

''' <summary>The application's permission functions, called through Functions.Execute.</summary>
Public Module 权限函数

    ''' <summary>Whether the signed-in user holds the permission Args(0) (with or without its 【】): the keys
    ''' stand as 【key】 in the permission set loaded at sign-in.</summary>
    Public Function ZMQX(ByVal ParamArray Args() As Object) As Object
        Dim key As String = CStr(Args(0)).Trim("【"c, "】"c)
        Return key > "" AndAlso ("" & _初始加载权限).Contains("【" & key & "】")
    End Function

    ''' <summary>The loaded account (a row of a loaded table with the columns id and accountMainManagerId) whose id is
    ''' accountId, or Nothing.</summary>
    Private Function 账号(ByVal accountId As Object) As Foxtable.DataRow
        For Each dt As Foxtable.DataTable In DataTables
            If dt.DataCols.Contains("id") AndAlso dt.DataCols.Contains("accountMainManagerId") Then
                Dim r As Foxtable.DataRow = dt.Find("id = " & CLng(accountId))
                If r IsNot Nothing Then Return r
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Whether the signed-in user may change the password of the account Args(0): he is its manager
    ''' (accountManagerId) or its chief manager (accountMainManagerId).</summary>
    Public Function 是否有修改密码权限(ByVal ParamArray Args() As Object) As Object
        Dim r As Foxtable.DataRow = 账号(Args(0))
        If r Is Nothing OrElse _UserID = "" Then Return False
        Return r("accountMainManagerId") = _UserID OrElse (r.BaseRow.Table.Columns.Contains("accountManagerId") AndAlso r("accountManagerId") = _UserID)
    End Function

    ''' <summary>Whether the signed-in user may change the chief manager of the account Args(0): he is its chief
    ''' manager, or it has none yet.</summary>
    Public Function 是否有修改总管理人权限(ByVal ParamArray Args() As Object) As Object
        Dim r As Foxtable.DataRow = 账号(Args(0))
        If r Is Nothing OrElse _UserID = "" Then Return False
        Return r("accountMainManagerId") = "" OrElse r("accountMainManagerId") = _UserID
    End Function

    ''' <summary>Whether the signed-in user may edit the market (基础档案_终端科室) whose _Identify is Args(0): he holds
    ''' the market-editing permission or is the market's responsible staff.</summary>
    Public Function 判断是否有市场编辑权限(ByVal ParamArray Args() As Object) As Object
        If ZMQX("销售协调_市场_市场管理_编辑") Then Return True
        Return 参数命令(DtSourceOne, "Select 市场负责员工编号 From 基础档案_终端科室 Where _Identify = @p0", CLng(Args(0))).ExecuteScalar() & "" = _UserID & "" AndAlso _UserID > ""
    End Function

    ''' <summary>Whether the signed-in user may view the contracts of person type Args(0) (销售, 非销售) at company
    ''' Args(1): he holds the permission 劳资_劳动合同_type_company.</summary>
    Public Function 判断是否有合同查看权限(ByVal ParamArray Args() As Object) As Object
        Return ZMQX("劳资_劳动合同_" & Args(0) & "_" & Args(1))
    End Function

    ''' <summary>Whether the signed-in user keeps (sKeeperStaffId) a fixed asset card of lyg_fa_cards.</summary>
    Public Function 是否固定资产保管人(ByVal ParamArray Args() As Object) As Object
        Return _UserID > "" AndAlso CLng(参数命令(DtSourceOne, "Select Count(*) From lyg_fa_cards Where sKeeperStaffId = @p0", _UserID).ExecuteScalar()) > 0
    End Function

    ''' <summary>Whether the company Args(0) is a special company: one other than the group's own valmefen companies,
    ''' as the contract list marks them.</summary>
    Public Function 是否特殊公司人员(ByVal ParamArray Args() As Object) As Object
        Return Not CStr(Args(0) & "").Contains("valmefen")
    End Function

    ''' <summary>Whether the signed-in user is the superior (上级编号) of a non-sales employee in service.</summary>
    Public Function 是否非销考勤主管(ByVal ParamArray Args() As Object) As Object
        Return _UserID > "" AndAlso CLng(参数命令(DtSourceOne, "Select Count(*) From 基础档案_员工 Where 上级编号 = @p0 And 职员身份 = '非销售' And 雇佣状态 = '在职'", _UserID).ExecuteScalar()) > 0
    End Function

    ''' <summary>The row filters (SQL predicates) that the signed-in user may see of the data domain Args(0)
    ''' (lyg_data_permission), as a list its callers extend and join with Or.</summary>
    Public Function 获取动态数据权限(ByVal ParamArray Args() As Object) As Object
        Dim dt As Foxtable.DataTable = 参数命令(DtSourceOne, "Select condition From lyg_data_permission Where staffId = @p0 And domain = @p1 Order By id", _UserID, CStr(Args(0))).ExecuteReader()
        Return dt.DataRows.Select(Function(r) "(" & CStr(r("condition")) & ")").ToList()
    End Function

    ''' <summary>The names of the employees whose permission set (基础档案_员工.授权) holds the key Args(0), joined with ",".</summary>
    Public Function 查询全部授权人员(ByVal ParamArray Args() As Object) As Object
        Dim key As String = "【" & CStr(Args(0)).Trim("【"c, "】"c) & "】"
        Dim dt As Foxtable.DataTable = 参数命令(DtSourceOne, "Select 员工姓名 From 基础档案_员工 Where 授权 Like @p0 Order By 员工编号", "%" & key & "%").ExecuteReader()
        Return String.Join(",", dt.DataRows.Select(Function(r) CStr(r("员工姓名"))))
    End Function
End Module
