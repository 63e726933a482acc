Option Compare Text
Imports Foxtable

''' <summary>The application's prescription syncs, called through Functions.Execute: jobs of the Kettle ETL
''' server (Carte) that bring the 医易网 doctors and prescription orders into the application's data.</summary>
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
End Module
