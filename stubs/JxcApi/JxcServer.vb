' Small local replacement of the API of a 进销存 (purchase-sales-stock) system, the main one or 畅皓's (which
' can't be had here), on 127.0.0.1. Each call is a POST of JSON answered with code, errmsg and data:
' /storage/createByThirdSalor makes the stock point of a third-level distributor unless it has one,
' /market/delete removes a market-to-stock-point match, /storage/hospitalCount counts the hospitals matched
' to a stock point, /area/setManager sets the manager of a province or city node.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace JxcApi

    Public Class JxcServer
        Inherits LocalServer.HttpServer
        Private ReadOnly gate As New Object
        Private lastId As Integer
        ''' <summary>The stock points: id and the distributor whose point it is.</summary>
        Public ReadOnly Property Storages As New Dictionary(Of Integer, String)
        ''' <summary>The market matches: id, then the stock point and the hospital.</summary>
        Public ReadOnly Property Markets As New Dictionary(Of Integer, KeyValuePair(Of Integer, String))
        ''' <summary>The province and city nodes: id and the manager's staff id.</summary>
        Public ReadOnly Property Areas As New Dictionary(Of Integer, String)

        Private Shared Function Answer(ByVal code As Integer, ByVal msg As String, Optional ByVal data As JToken = Nothing) As JObject
            Return New JObject From {{"code", code}, {"errmsg", msg}, {"data", data}}
        End Function

        Protected Overrides Function Reply(ByVal context As HttpListenerContext) As String
            Dim body As JObject = JObject.Parse(BodyText(context))
            Dim result As JObject
            SyncLock gate
                result = Handle(context.Request.Url.AbsolutePath, body)
            End SyncLock
            Return result.ToString()
        End Function

        Private Function Handle(ByVal path As String, ByVal body As JObject) As JObject
            Select Case path
                Case "/storage/createByThirdSalor"
                    Dim name As String = If(CStr(body("thirdSalor")), "").Trim()
                    If name = "" Then Return Answer(400, "三级分销不能为空")
                    Dim have = Storages.Where(Function(s) s.Value = name).ToList()
                    If have.Count > 0 Then Return Answer(200, "库存点已存在", New JObject From {{"id", have(0).Key}, {"created", False}})
                    lastId += 1
                    Storages(lastId) = name
                    Return Answer(200, "创建成功", New JObject From {{"id", lastId}, {"created", True}})
                Case "/market/delete"
                    Return If(Markets.Remove(CInt(body("id"))), Answer(200, "删除成功"), Answer(404, "匹配关系不存在"))
                Case "/storage/hospitalCount"
                    Dim id As Integer = CInt(body("storageId"))
                    If Not Storages.ContainsKey(id) Then Return Answer(404, "库存点不存在")
                    Return Answer(200, "ok", Markets.Values.Where(Function(m) m.Key = id).Select(Function(m) m.Value).Distinct().Count())
                Case "/area/setManager"
                    Dim id As Integer = CInt(body("id"))
                    If Not Areas.ContainsKey(id) Then Return Answer(404, "节点不存在")
                    If If(CStr(body("managerStaffId")), "") = "" Then Return Answer(400, "管理人员不能为空")
                    Areas(id) = CStr(body("managerStaffId"))
                    Return Answer(200, "设置成功")
                Case Else
                    Return Answer(404, "not found")
            End Select
        End Function
    End Class

End Namespace
