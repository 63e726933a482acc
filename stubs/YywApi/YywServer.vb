' Small local replacement of the 医易网 (online pharmacy) open API (which can't be had here), on 127.0.0.1.
' Each call is a POST of JSON, signed in its query: client, timestamp and sign, the lower-case MD5 of
' client & timestamp & secret. /order/confirmReceive and /mall/order/confirmReceive mark a known order
' (prescription or mall) received; /doctor/points/sync keeps a doctor's 易积分 of a month.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace YywApi

    Public Class YywServer
        Inherits LocalServer.HttpServer
        Private ReadOnly secrets As New Dictionary(Of String, String)
        ''' <summary>The prescription orders by number, and their status.</summary>
        Public ReadOnly Property Orders As New Concurrent.ConcurrentDictionary(Of String, String)
        ''' <summary>The mall orders by number, and their status.</summary>
        Public ReadOnly Property MallOrders As New Concurrent.ConcurrentDictionary(Of String, String)
        ''' <summary>The points kept, by doctor id and month ("id|yyyyMM").</summary>
        Public ReadOnly Property Points As New Concurrent.ConcurrentDictionary(Of String, Decimal)

        ''' <summary>Registers a client: its id and secret.</summary>
        Public Sub AddClient(ByVal client As String, ByVal secret As String)
            secrets(client) = secret
        End Sub

        Private Shared Function Md5(ByVal value As String) As String
            Using h As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
                Return String.Concat(h.ComputeHash(System.Text.Encoding.UTF8.GetBytes(value)).Select(Function(b) b.ToString("x2")))
            End Using
        End Function

        Private Shared Function Answer(ByVal code As Integer, ByVal msg As String) As JObject
            Return New JObject From {{"code", code}, {"msg", msg}}
        End Function

        Protected Overrides Function Reply(ByVal context As HttpListenerContext) As String
            Dim q = context.Request.QueryString
            Dim body As JObject = JObject.Parse(If(BodyText(context), "{}"))
            Dim secret As String = Nothing
            Dim result As JObject
            If Not secrets.TryGetValue(If(q("client"), ""), secret) OrElse q("sign") <> Md5(q("client") & q("timestamp") & secret) Then
                result = Answer(401, "签名错误")
            Else
                Select Case context.Request.Url.AbsolutePath
                    Case "/order/confirmReceive"
                        result = Confirm(Orders, CStr(body("orderNo")))
                    Case "/mall/order/confirmReceive"
                        result = Confirm(MallOrders, CStr(body("orderNo")))
                    Case "/doctor/points/sync"
                        Dim money As Decimal
                        If Not Text.RegularExpressions.Regex.IsMatch(CStr(body("month")), "^\d{4}(0[1-9]|1[0-2])$") OrElse Not Decimal.TryParse(CStr(body("moneyBeforeCerti")), money) OrElse CStr(body("doctorId")) = "" Then
                            result = Answer(400, "参数错误")
                        Else
                            Points(CStr(body("doctorId")) & "|" & CStr(body("month"))) = money
                            result = Answer(200, "同步成功")
                        End If
                    Case Else
                        result = Answer(404, "not found")
                End Select
            End If
            Return result.ToString()
        End Function

        Private Shared Function Confirm(ByVal orders As Concurrent.ConcurrentDictionary(Of String, String), ByVal orderNo As String) As JObject
            Dim status As String = Nothing
            If Not orders.TryGetValue(If(orderNo, ""), status) Then Return Answer(404, "订单不存在")
            If status = "已收货" Then Return Answer(400, "订单已收货")
            orders(orderNo) = "已收货"
            Return Answer(200, "确认收货成功")
        End Function
    End Class

End Namespace
