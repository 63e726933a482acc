' Event handlers for Foxtable forms and controls. The load handler fills a form table with the
' current month's dispatch records and then sets captions, number formats, the header and named
' styles. The region handler splits a region code into 2-, 4-, 6- and 8-character prefixes and
' shows each level's name through RegionName. The remaining handlers copy a shared variable into a
' form control, or run a named function and launch its result as a process.
Option Compare Text
Imports System
Imports System.Data
Imports Foxtable
Imports Foxtable.Data
Imports Foxtable.Web
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports Newtonsoft
Imports System.Web

Partial Public Module UserCode

Sub ADHH7sDT84ZVA5lKl(ByVal e As Foxtable.FormEventArgs)

    ' Runs the connection function first, before the fill below reads from the named data source.
    Functions.Execute("连接用友数据库")

    ' Year and month are read once, so the y and m controls and the SQL filter always agree.
    Dim year_ As Integer = Now.Year
    Dim month_ As Integer = Now.Month
    e.Form.Controls("y").value = year_
    e.Form.Controls("m").value = month_

    ' Every 条件 placeholder in the stored SQL text is replaced with a date filter. For month 3 this
    ' gives "year(DispatchList.dDate) = <year> And month(DispatchList.dDate) = 3".
    Dim sql_ As String = e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & year_ & " And month(DispatchList.dDate) = " & month_)

    ' The table is found by the form name plus "_Table1", so each form using this handler needs a
    ' table named that way.
    Dim dt = Tables(e.Form.Name & "_Table1")

    dt.Fill(sql_, "用友数据源", True)

    Dim fieldNames = {"cDLCode", "dDate", "cCusCode", "cCusName", "cSOCode", "cCusDefine1", "cDCName", "moneySum", "changdi1", "changdi2", "changdi3", "changdi4", "changdi5", "changhao1", "changhao2", "changhao3", "changhao4", "changhao5", "dianci", "dianci2", "dianci3", "dianci4", "bloodPrick", "discountSum", "cSTName", "customerType", "cMemo", "pollen1", "pollen2", "pollen3", "pollen4", "changdiMoneySum", "changhaoMoneySum", "bloodPrickMoneySum", "dianciMoneySum", "pollenMoneySum", "indc_changdi", "indc_changhao", "indc_dianci", "indc_bloodPrick", "indc_pollen"}
    ' This array is matched to fieldNames by index, so both must keep the same order and length (41
    ' entries each). Otherwise a column gets the wrong caption or the loop overruns captions.
    Dim captions = {"发货单号", "发货日期", "客户编号", "客户名称", "销售订单编号", "付款方式", "销售部门", "价税合计", "销售畅迪_1号", "销售畅迪_2号", "销售畅迪_3号", "销售畅迪_4号", "销售畅迪_5号", "销售畅皓_1号", "销售畅皓_2号", "销售畅皓_3号", "销售畅皓_4号", "销售畅皓_5号", "销售畅点_畅点", "销售畅点_畅点2", "销售畅点_畅点3", "销售畅点_畅点4", "销售出库_采血针", "返利", "销售类型", "客户类型", "发货备注", "花粉点刺_黄花蒿", "花粉点刺_白桦", "花粉点刺_葎草", "花粉点刺_悬铃木", "价税合计_畅迪", "价税合计_畅皓", "价税合计_点刺针", "价税合计_畅点", "价税合计_花粉", "返利_畅迪", "返利_畅皓", "返利_点刺", "返利_点刺针", "返利_花粉"}

    ' The loop runs over the length of fieldNames, and each index reads the caption at the same
    ' position.
    For i1 = 0 To fieldNames.Length - 1
        dt.Cols(fieldNames(i1)).Caption = captions(i1)
    Next

    ' Money, rebate and indc columns show two decimals, while quantity columns below show whole
    ' numbers.
    dt.DataTable.DataCols("moneySum").SetFormat("0.00")

    Dim changdi() = {"changdi1", "changdi2", "changdi3", "changdi4", "changdi5", "changhao1", "changhao2", "changhao3", "changhao4", "changhao5"}

    For Each i2 In changdi
        dt.DataTable.DataCols(i2).SetFormat("0")
    Next


    dt.DataTable.DataCols("dianci").SetFormat("0")
    dt.DataTable.DataCols("dianci2").SetFormat("0")
    dt.DataTable.DataCols("dianci3").SetFormat("0")
    dt.DataTable.DataCols("pollen1").SetFormat("0")
    dt.DataTable.DataCols("pollen2").SetFormat("0")
    dt.DataTable.DataCols("pollen3").SetFormat("0")
    dt.DataTable.DataCols("pollen4").SetFormat("0")
    dt.DataTable.DataCols("bloodPrick").SetFormat("0")
    dt.DataTable.DataCols("discountSum").SetFormat("0.00")

    dt.DataTable.DataCols("changdiMoneySum").SetFormat("0.00")
    dt.DataTable.DataCols("changhaoMoneySum").SetFormat("0.00")
    dt.DataTable.DataCols("bloodPrickMoneySum").SetFormat("0.00")
    dt.DataTable.DataCols("dianciMoneySum").SetFormat("0.00")
    dt.DataTable.DataCols("pollenMoneySum").SetFormat("0.00")


    dt.DataTable.DataCols("indc_changdi").SetFormat("0.00")
    dt.DataTable.DataCols("indc_changhao").SetFormat("0.00")
    dt.DataTable.DataCols("indc_dianci").SetFormat("0.00")
    dt.DataTable.DataCols("indc_bloodPrick").SetFormat("0.00")
    dt.DataTable.DataCols("indc_pollen").SetFormat("0.00")



    ' Called after the caption loop, so the header is built from the captions set there.
    dt.DataTable.BuildHeader()

    ' The visible columns and their widths come from the text stored in the "header" control.
    dt.SetColVisibleWidth(e.Form.Controls("header").text)


    ' Registers styles by name, each with a pair of colours.
    dt.DataTable.AddUserStyle("直供", Color.Lime, Color.Black)
    dt.DataTable.AddUserStyle("畅皓销售", Color.Lime, Color.Black)
    dt.DataTable.AddUserStyle("灰色", Color.White, Color.Gainsboro)

End Sub

''' <summary>
''' Looks up the first row whose 地区编码 equals code, doubling any single quote so it cannot end the
''' filter literal. Returns "" when no row matches, otherwise the 地区名称 value.
''' </summary>
Private Function RegionName(ByVal code As String) As Object
    Dim dr As Foxtable.DataRow = DataTables("基础档案_行政区域").Find("地区编码 = '" & code.Replace("'", "''") & "'")
    If dr Is Nothing Then Return ""
    Return dr.item("地区名称")
End Function

Sub A2jZMYD1DzCoz1k2B(ByVal e As Foxtable.ControlEventArgs)

    ' Each level of a region code adds two characters. For "11010203" the lookups are "11",
    ' "1101", "110102" and "11010203". Shorter codes clear the lower boxes, and any other length
    ' leaves all four unchanged.
    If e.Sender.text.length = 2 Then
        e.Form.Controls("国").text = RegionName(e.Sender.text.Substring(0, 2))
        e.Form.Controls("省").text = ""
        e.Form.Controls("市").text = ""
        e.Form.Controls("县").text = ""
    ElseIf e.Sender.text.length = 4 Then
        e.Form.Controls("国").text = RegionName(e.Sender.text.Substring(0, 2))
        e.Form.Controls("省").text = RegionName(e.Sender.text.Substring(0, 4))
        e.Form.Controls("市").text = ""
        e.Form.Controls("县").text = ""
    ElseIf e.Sender.text.length = 6 Then
        e.Form.Controls("国").text = RegionName(e.Sender.text.Substring(0, 2))
        e.Form.Controls("省").text = RegionName(e.Sender.text.Substring(0, 4))
        e.Form.Controls("市").text = RegionName(e.Sender.text.Substring(0, 6))
        e.Form.Controls("县").text = ""
    ElseIf e.Sender.text.length = 8 Then
        e.Form.Controls("国").text = RegionName(e.Sender.text.Substring(0, 2))
        e.Form.Controls("省").text = RegionName(e.Sender.text.Substring(0, 4))
        e.Form.Controls("市").text = RegionName(e.Sender.text.Substring(0, 6))
        e.Form.Controls("县").text = RegionName(e.Sender.text.Substring(0, 8))
    End If


End Sub



Sub ASu9k7zRjGJJc2CAS(ByVal e As Foxtable.FormEventArgs)

    ' Shows text the opener left in the shared variable, so that variable must be set before this
    ' form opens.
    e.Form.Controls("操作").text = Vars("窗口传递参数文本")


End Sub

Sub ADMAgzbggXzSmzN03(ByVal e As Foxtable.ControlEventArgs)

End Sub

Sub An4wNOhkuqT5Zlnta(ByVal e As Foxtable.ControlEventArgs)
    ' The function's return value is used as the file the process starts.
    Dim file As String = Functions.Execute("生成简历库单点登录")

    Dim p As New Foxtable.Process
    p.File = file
    p.Start()

End Sub


End Module
