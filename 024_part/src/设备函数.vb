Option Compare Text
Imports Foxtable

''' <summary>The application's fixed-asset and equipment functions, called through Functions.Execute.</summary>
Public Module 设备函数

    ''' <summary>A command on the application's data source with its parameters (name, value, ...).</summary>
    Private Function Command(ByVal sql As String, ByVal ParamArray values() As Object) As SQLCommand
        Dim cmd As New SQLCommand With {.ConnectionName = DtSourceOne, .CommandText = sql}
        For i As Integer = 0 To values.Length - 2 Step 2
            cmd.Parameters.Add(CStr(values(i)), values(i + 1))
        Next
        Return cmd
    End Function

    ''' <summary>Moves the asset card Args(0) from the storage location Args(1) to Args(2) (0: no location):
    ''' its sSiteId and its location text sSite, the position's completeName.</summary>
    Public Function 变更存放位置(ByVal ParamArray Args() As Object) As Object
        Dim siteId As Integer = CInt(Args(2))
        Dim site As Object = If(siteId = 0, "", Command("select completeName from lyg_fa_cards_position where id = @id", "@id", siteId).ExecuteScalar())
        Command("update lyg_fa_cards set sSiteId = @site, sSite = @name where id = @id and isnull(sSiteId, 0) = @old",
                "@site", siteId, "@name", If(site, ""), "@id", CInt(Args(0)), "@old", CInt(Args(1))).ExecuteNonQuery()
        Return Nothing
    End Function

    ''' <summary>The next device number of the company Args(0) and the type Args(1) (two letters): the type,
    ''' the year and a three-digit number that goes up by Args(3) within the company, type and year, and
    ''' starts again at Args(3) in a new year. Args(2), the device, keeps no number yet.</summary>
    Public Function 自动生成新设备编码(ByVal ParamArray Args() As Object) As Object
        Dim prefix As String = CStr(Args(1)) & Date.Today.Year
        Dim taken As Foxtable.DataTable = Command("select newDeviceNum from lyg_fa_cards where sCompanyName = @company and newDeviceNum like @prefix and id <> @id",
                                                  "@company", CStr(Args(0)), "@prefix", prefix & "%", "@id", CInt(Args(2))).ExecuteReader()
        Dim last As Integer = 0, n As Integer
        For Each r As Foxtable.DataRow In taken.DataRows
            Dim code As String = CStr(r("newDeviceNum"))
            If code.Length > prefix.Length AndAlso Integer.TryParse(code.Substring(prefix.Length), n) Then last = Math.Max(last, n)
        Next
        Return prefix & Format(last + CInt(Args(3)), "000")
    End Function

    ''' <summary>Rebuilds the year Args(1)'s maintenance dates of the device Args(0): for each of its plans
    ''' (lyg_fa_cards_keep_plan), the dates not yet done are dropped and planned anew, every keepFreqMonth
    ''' months from the last maintenance (recentDate, else startDate), leaving out the dates already done.</summary>
    Public Function 更新设备维护年度计划(ByVal ParamArray Args() As Object) As Object
        Dim deviceId As Integer = CInt(Args(0)), first As New Date(CInt(Args(1)), 1, 1)
        Dim plans As Foxtable.DataTable = Command("select * from lyg_fa_cards_keep_plan where deviceId = @id", "@id", deviceId).ExecuteReader()
        For Each plan As Foxtable.DataRow In plans.DataRows
            Dim months As Integer = CInt(plan("keepFreqMonth")), recent As Object = plan("recentDate")
            Command("delete from lyg_fa_cards_keep_result where planId = @plan and finishDate is null and planDate >= @from and planDate < @to",
                    "@plan", plan("id"), "@from", first, "@to", first.AddYears(1)).ExecuteNonQuery()
            If months <= 0 OrElse If(recent, plan("startDate")) Is Nothing Then Continue For
            Dim start As Date = CDate(If(recent, plan("startDate")))
            Dim k As Integer = If(recent Is Nothing, 0, 1)
            Do While start.AddMonths(k * months) < first.AddYears(1)
                Dim day As Date = start.AddMonths(k * months)
                k += 1
                If day < first Then Continue Do
                If CLng(Command("select count(*) from lyg_fa_cards_keep_result where planId = @plan and planDate = @day", "@plan", plan("id"), "@day", day).ExecuteScalar()) > 0 Then Continue Do
                Command("insert into lyg_fa_cards_keep_result (planId, deviceId, keepPlan, KeepFreq, keepFreqIcon, keepStaffId, keepStaffName, planDate, status, createTime) values (@plan, @device, @keepPlan, @freq, @icon, @staffId, @staffName, @day, '未完成', @now)",
                        "@plan", plan("id"), "@device", deviceId, "@keepPlan", plan("keepPlan"), "@freq", plan("keepFreq"), "@icon", plan("keepFreqIcon"),
                        "@staffId", plan("keepStaffId"), "@staffName", plan("keepStaffName"), "@day", day, "@now", Now).ExecuteNonQuery()
            Loop
        Next
        Return Nothing
    End Function
End Module
