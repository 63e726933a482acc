' Plain stand-in of the Kettle (Pentaho) Carte ETL server (which can't be had here, and whose jobs move data
' between other systems), on 127.0.0.1: /kettle/executeJob/ takes a job of the repository by name, with
' basic sign-in, keeps the run (job and parameters) and answers the Carte web result with the run's id.
Imports System.Net

Namespace KettleCarte

    Public Class CarteServer
        Inherits LocalServer.HttpServer
        Private ReadOnly account As String
        ''' <summary>The jobs run: the job's name and its parameters.</summary>
        Public ReadOnly Property Runs As New Concurrent.ConcurrentQueue(Of KeyValuePair(Of String, Dictionary(Of String, String)))

        ''' <summary>A server that signs in the user and password given.</summary>
        Public Sub New(ByVal user As String, ByVal password As String)
            MyBase.New("text/xml; charset=utf-8")
            account = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(user & ":" & password))
        End Sub

        Protected Overrides Function Reply(ByVal context As HttpListenerContext) As String
            Dim q = context.Request.QueryString
            Dim answer As String
            If context.Request.Headers("Authorization") <> "Basic " & account Then
                context.Response.StatusCode = 401
                answer = "<webresult><result>ERROR</result><message>Unauthorized</message></webresult>"
            ElseIf context.Request.Url.AbsolutePath.TrimEnd("/"c) <> "/kettle/executeJob" OrElse If(q("job"), "") = "" Then
                answer = "<webresult><result>ERROR</result><message>Unable to find job</message></webresult>"
            Else
                Dim params As New Dictionary(Of String, String)
                For Each key As String In q.AllKeys.Where(Function(k) k <> "job" AndAlso k <> "level")
                    params(key) = q(key)
                Next
                Runs.Enqueue(New KeyValuePair(Of String, Dictionary(Of String, String))(q("job"), params))
                answer = "<webresult><result>OK</result><message>Job started</message><id>" & Guid.NewGuid().ToString() & "</id></webresult>"
            End If
            Return answer
        End Function
    End Class

End Namespace
