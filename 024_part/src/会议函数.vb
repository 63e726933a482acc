Option Compare Text
Imports Foxtable

''' <summary>The application's meeting functions, called through Functions.Execute.</summary>
Public Module 会议函数
    Private ReadOnly draw As New Random

    ''' <summary>Splits the amount Args(0) into its groups, largest first: one a decimal place that is not
    ''' zero, each the place's digit times its power of ten (e.g. 305 gives 300 and 5).</summary>
    Public Function 会议金额分组(ByVal ParamArray Args() As Object) As Object
        Dim groups As New List(Of Integer)
        Dim amount As Integer = Math.Abs(CInt(Args(0))), place As Integer = 1
        Do While amount > 0
            If amount Mod 10 > 0 Then groups.Insert(0, (amount Mod 10) * place)
            amount \= 10
            place *= 10
        Loop
        Return groups
    End Function

    ''' <summary>"name|province|city" of a meeting of the month Args(1) of the year Args(0) in a city drawn
    ''' from the region table (codes: 2 characters a province, 4 a city in it); the name is the month, the
    ''' place (the city, or the province where byProvince) and the kind. "error" when there is no city.</summary>
    Private Function MeetingName(ByVal Args() As Object, ByVal kind As String, ByVal byProvince As Boolean) As String
        Dim regions As Foxtable.DataTable = FindTable(DtSourceOne, "基础档案_行政区域", "地区编码, 地区名称", "地区编码 like '__' or 地区编码 like '____'")
        Dim provinces As Dictionary(Of String, String) = regions.DataRows.Where(Function(r) CStr(r("地区编码")).Length = 2).ToDictionary(Function(r) CStr(r("地区编码")), Function(r) CStr(r("地区名称")))
        Dim cities As List(Of Foxtable.DataRow) = regions.DataRows.Where(Function(r) CStr(r("地区编码")).Length = 4 AndAlso provinces.ContainsKey(CStr(r("地区编码")).Substring(0, 2))).ToList()
        If cities.Count = 0 Then Return "error"
        Dim city As Foxtable.DataRow = cities(draw.Next(cities.Count))
        Dim province As String = provinces(CStr(city("地区编码")).Substring(0, 2))
        Return CInt(Args(0)) & "年" & CInt(Args(1)) & "月" & If(byProvince, province, CStr(city("地区名称"))) & kind & "|" & province & "|" & CStr(city("地区名称"))
    End Function

    ''' <summary>A 城市会 of the month Args(1) of the year Args(0): "name|province|city", "error" when there is no city.</summary>
    Public Function 生成城市会名称(ByVal ParamArray Args() As Object) As Object
        Return MeetingName(Args, "城市会", False)
    End Function

    ''' <summary>A 学术论坛 of the month Args(1) of the year Args(0), named after the province: "name|province|city",
    ''' "error" when there is no city.</summary>
    Public Function 生成学术论坛名称(ByVal ParamArray Args() As Object) As Object
        Return MeetingName(Args, "学术论坛", True)
    End Function

    ''' <summary>A 沙龙会 of the month Args(1) of the year Args(0): "name|province|city", "error" when there is no city.</summary>
    Public Function 生成沙龙会名称(ByVal ParamArray Args() As Object) As Object
        Return MeetingName(Args, "沙龙会", False)
    End Function
End Module
