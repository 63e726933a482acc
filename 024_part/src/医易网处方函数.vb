Option Compare Text
Imports Foxtable

''' <summary>The application's prescription syncs, called through Functions.Execute: jobs of the Kettle ETL
''' server (Carte) that bring the 医易网 doctors and prescription orders into the application's data, and what is
''' computed on them: the orders' df (yyw_order: hospitalId, drug1 ... drug5, df, createTime) from the hospitals'
''' df a unit of each product (lyg_hospital_df: hospitalId, df_1 ... df_5), and the doctors' type.</summary>
Public Module 医易网处方函数
    'Kettle(Carte)服务器地址与账号
    Public KettleHost As String = "http://kettle.corp.example:8080"
    Public KettleUser As String = "YOUR_KETTLE_USER"
    Public KettlePassword As String = "YOUR_KETTLE_PASSWORD"

    ''' <summary>Starts the repository job of that name on the Carte server with the parameters (name, value,
    ''' ...); returns the run's id, and throws when the server refuses the job.</summary>
    Private Function RunJob(ByVal job As String, ByVal ParamArray params() As String) As String
        Dim url As String = KettleHost & "/kettle/executeJob/?job=" & Uri.EscapeDataString(job) & "&level=Basic"
        For i As Integer = 0 To params.Length - 2 Step 2
            url &= "&" & Uri.EscapeDataString(params(i)) & "=" & Uri.EscapeDataString(params(i + 1))
        Next
        Using web As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
            web.Headers(System.Net.HttpRequestHeader.Authorization) = "Basic " & Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(KettleUser & ":" & KettlePassword))
            Dim result As XElement = XElement.Parse(web.DownloadString(url))
            If CStr(result.Element("result")) <> "OK" Then Throw New InvalidOperationException("Kettle: " & CStr(result.Element("message")))
            Return CStr(result.Element("id"))
        End Using
    End Function

    ''' <summary>Runs the Kettle job that syncs the doctors' information.</summary>
    Public Function 从kettle同步医生信息(ByVal ParamArray Args() As Object) As Object
        Return RunJob("同步医生信息")
    End Function

    ''' <summary>Runs the Kettle job that syncs last month's prescription orders (parameters year and month).</summary>
    Public Function 从kettle同步处方订单(ByVal ParamArray Args() As Object) As Object
        Dim last As Date = Now.AddMonths(-1)
        Return RunJob("同步处方订单", "year", CStr(last.Year), "month", CStr(last.Month))
    End Function

    ''' <summary>Computes the df of every 医易网 order: the units of each product times its hospital's df of that
    ''' product (0 for a hospital without df). Returns the number of orders computed.</summary>
    Public Function 计算yyw订单df值(ByVal ParamArray Args() As Object) As Object
        Dim units As String = String.Join(" + ", Enumerable.Range(1, 5).Select(Function(i) "IsNull(h.df_" & i & ", 0) * IsNull(yyw_order.drug" & i & ", 0)"))
        Return 参数命令(DtSourceOne, "Update yyw_order Set df = IsNull((Select " & units & " From lyg_hospital_df h Where h.hospitalId = yyw_order.hospitalId), 0)").ExecuteNonQuery()
    End Function

    ''' <summary>Updates the 医易网 df of the sales declaration summary of the month Args(0)/Args(1)
    ''' (lyg_sales_declare_summary: belongedYear, belongedMonth, hospitalId, yywDf): each hospital's row takes the
    ''' df of the hospital's 医易网 orders made in that month. Returns the number of rows updated.</summary>
    Public Function 按月更新销量申报汇总医易网df值(ByVal ParamArray Args() As Object) As Object
        Dim first As New Date(CInt(Args(0)), CInt(Args(1)), 1)
        Return 参数命令(DtSourceOne, "Update lyg_sales_declare_summary Set yywDf = IsNull((Select Sum(o.df) From yyw_order o Where o.hospitalId = lyg_sales_declare_summary.hospitalId And o.createTime >= @p0 And o.createTime < @p1), 0) Where belongedYear = @p2 And belongedMonth = @p3",
                       Format(first, "yyyy-MM-dd"), Format(first.AddMonths(1), "yyyy-MM-dd"), first.Year, first.Month).ExecuteNonQuery()
    End Function

    ''' <summary>Updates the 医易网 doctor Args(0) (yyw_doctor: doctor_id, staffId, staffName, doctor_type) after its
    ''' default group changed: it takes the staff of its default group (yyw_doctor_group: doctor_id, staff_id,
    ''' staff_name, is_default 1), and as its type that staff's 职员身份 (销售 or 非销售; "" when the default group has
    ''' no staff). Returns the type.</summary>
    Public Function 更新医生类型(ByVal ParamArray Args() As Object) As Object
        Dim doctorId As Integer = CInt(Args(0))
        Dim groups As Foxtable.DataTable = 参数命令(DtSourceOne, "Select staff_id, staff_name From yyw_doctor_group Where doctor_id = @p0 And is_default = 1", doctorId).ExecuteReader()
        Dim staffId As String = If(groups.DataRows.Count = 0, "", CStr(groups.DataRows(0)("staff_id")))
        Dim staffName As String = If(groups.DataRows.Count = 0, "", CStr(groups.DataRows(0)("staff_name")))
        Dim type As String = If(staffId = "", "", "" & 参数命令(DtSourceOne, "Select 职员身份 From 基础档案_员工 Where 员工编号 = @p0", staffId).ExecuteScalar())
        参数命令(DtSourceOne, "Update yyw_doctor Set staffId = @p0, staffName = @p1, doctor_type = @p2 Where doctor_id = @p3", staffId, staffName, type, doctorId).ExecuteNonQuery()
        Return type
    End Function
End Module
