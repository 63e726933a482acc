' Event handlers for Foxtable forms. Most handlers work on a table whose name is the form's name
' plus a suffix such as _Table1 or _Table2, and a few name a fixed table instead. Form-open
' handlers either copy the current row of a table into the form's controls, or load, sort and
' relabel a table. Button and textbox handlers search, save, load by year and month, add a row or
' close the form. The handlers keep no state of their own and share data only through the Tables
' collection and its Current rows.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode
    ''' <summary>
    ''' Copies the current row of the fixed table 管理模块_市场安排总览_人员添加_Table2 into this form's controls,
    ''' so that table must already have a selected row when the form opens. Each control takes the
    ''' column of the same name, except 姓名2, which shows 姓名 a second time.
    ''' </summary>
    Public Sub ATklMd2xEjPKkf8HQ(ByVal e As Foxtable.FormEventArgs) '窗体打开后
        e.Form.Controls("录入").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("录入")
        e.Form.Controls("日期").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("日期")
        e.Form.Controls("简历来源").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("简历来源")
        e.Form.Controls("联系电话").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("联系电话")
        e.Form.Controls("职位").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("职位")
        e.Form.Controls("籍贯").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("籍贯")
        e.Form.Controls("姓名").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("姓名")
        e.Form.Controls("姓名2").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("姓名")
        e.Form.Controls("性别").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("性别")
        e.Form.Controls("学校").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("学校")
        e.Form.Controls("专业").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("专业")
        e.Form.Controls("最高学历").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("最高学历")
        e.Form.Controls("QQ").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("QQ")
        e.Form.Controls("毕业时间").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("毕业时间")
        e.Form.Controls("可分配地点").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("可分配地点")
        e.Form.Controls("预计到岗时间").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("预计到岗时间")
        e.Form.Controls("招聘地点").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("招聘地点")
        e.Form.Controls("安排省份").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("安排省份")
        e.Form.Controls("安排城市").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("安排城市")
        e.Form.Controls("安排医院").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("安排医院")
        e.Form.Controls("安排科室").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("安排科室")
        e.Form.Controls("状态").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("状态")
        e.Form.Controls("安排情况备注").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("安排情况备注")
        e.Form.Controls("培训期数").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("培训期数")
        e.Form.Controls("三方情况").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("三方情况")
        e.Form.Controls("毕业时间").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("毕业时间")
        e.Form.Controls("安排跟踪").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("安排跟踪")
        e.Form.Controls("拜1").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("拜1")
        e.Form.Controls("拜2").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("拜2")
        e.Form.Controls("拜3").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("拜3")
        e.Form.Controls("拜4").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("拜4")
        e.Form.Controls("行为记录1").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("行为记录1")
        e.Form.Controls("行为记录2").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("行为记录2")
        e.Form.Controls("行为记录3").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("行为记录3")
        e.Form.Controls("行为记录4").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("行为记录4")
        e.Form.Controls("行为记录5").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("行为记录5")
        e.Form.Controls("积极性事例").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("积极性事例")
        e.Form.Controls("负因素").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("负因素")
        e.Form.Controls("日常信息").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("日常信息")
        e.Form.Controls("积极性评价").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("积极性评价")
        e.Form.Controls("学术成绩").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("学术成绩")
        e.Form.Controls("销售拜访成绩").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("销售拜访成绩")
        e.Form.Controls("拜访经理").text = Tables("管理模块_市场安排总览_人员添加_Table2").Current("拜访经理")
    End Sub
    Public Sub AOociTMhJ6OzWbNwt(ByVal e As Foxtable.FormEventArgs) '窗体打开后
        ' Only rows whose id is not null are loaded. The rows are then sorted by createTime
        ' descending so the newest come first, and the table name is passed to the function
        ' 表头中文化函数 after loading.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "id is not null"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Sort = "createTime desc"
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Public Sub AfpfPxNymJ9qFFT6f(ByVal e As Foxtable.ControlEventArgs) '按钮_单击

        Dim MoveTb As Foxtable.Table = Tables(e.Form.Name & "_Table2")

        ' When a row is selected, this handler does nothing.
        If MoveTb.Current Is Nothing Then MsgBox("未选中要移出的行")
    End Sub

    Public Sub AzyiuSd4Zn8xhyY7W(ByVal e As Foxtable.ControlEventArgs) '按钮_单击23
        e.Form.Close()
    End Sub


    Public Sub AlFkjlGHU24WGfcwy(ByVal e As Foxtable.ControlEventArgs) '输入框_文字已更改
        ' Single quotes are doubled so that a typed apostrophe stays inside the quoted like
        ' pattern, and [ ] * % are bracketed so they match literally. Empty text gives like '%%',
        ' which matches every row whose column is not null.
        Dim searchText As String = EscapeLikeFilterText(e.Sender.text)
        ' filterText starts as Nothing, and VB string concatenation treats Nothing as empty, so
        ' the first pass needs no special case.
        Dim filterText As String
        Dim strs() As String = {"员工姓名", "员工编号", "公司邮箱"}
        For Each str As String In strs
            filterText = filterText & " or " & str & " like '%" & searchText & "%'"
        Next
        ' Every clause is prefixed with " or ", so only the leading one must go. For the search
        ' text ab, " or 员工姓名 like '%ab%' or …" is first trimmed to "or 员工姓名…". Trim("o") then
        ' leaves "r 员工姓名…", and Trim("r") leaves " 员工姓名…". The tail ends in %' and is untouched.
        filterText = filterText.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = filterText
    End Sub

    Public Sub AcHG8MAjQIIRYBwLk(ByVal e As Foxtable.ControlEventArgs) '保存按钮_单击
        ' The current row is saved where it stands.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
        Tables(e.Form.Name & "_Table1").Current.Save()

    End Sub


    Public Sub ARKMQiL1NR3g85Zzy(ByVal e As Foxtable.ControlEventArgs) '按钮_单击
        Dim smonth As Integer
        Dim year, month As Integer

        ' The text is converted to Integer implicitly, so empty or non-numeric text throws here,
        ' before anything is loaded.
        year = e.Form.Controls("年").text
        month = e.Form.Controls("月").text

        ' DateTime.DaysInMonth throws ArgumentOutOfRangeException for a month outside 1 to 12, so
        ' the load below is reached only for a valid month. For 2024 and 2 it returns 29, which
        ' gives 2024-02-01 and 2024-02-29 below.
        smonth = DateTime.DaysInMonth(year, month)


        Dim fsdate As New DateTime(year, month, 1)

        Dim fedate As New DateTime(year, month, smonth)


        ' Filters on the stored 年 and 月 columns rather than on a date range. Year 2024 and month 2
        ' give " 年 =2024 and 月 =2  ".
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 年 =" & year & " and 月 =" & month & "  "
        Tables(e.Form.Name & "_Table1").DataTable.Load()


    End Sub

    Public Sub Asq6ISLmRtuh3yyfy(ByVal e As Foxtable.ControlEventArgs) '增加品牌_单击49
        ' Adds the row to the fixed table 新增快递单_Table1, whatever form raised the click.
        Tables("新增快递单_Table1").AddNew() '增加一行
    End Sub


End Module
