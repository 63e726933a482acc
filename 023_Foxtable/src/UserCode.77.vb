' Event handlers for Foxtable forms and controls. They open or show forms, set table filters, edit
' current rows and build one print preview. Values pass between forms through the shared Vars
' collection: a handler writes an entry before opening a form, and a load handler reads it, as the
' one that copies 窗口传递参数文本 into its status control does. Option Compare Text makes string
' comparisons in this module case-insensitive.
Option Compare Text

Imports C1.WinApi
Imports Foxtable
Imports Foxtable.Controls
Imports Foxtable.WinForm
Imports Foxtable.Sys.Enums
Imports System.Data.OleDb
Imports Foxtable.Compare
Imports C1.C1Excel
Imports C1.C1Report
Imports C1.C1Preview
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Text.Encoding
Imports Newtonsoft.Json

Partial Public Module UserCode

    ''' <summary>
    ''' Builds a preview of three columns of 基础档案_权限目录. Row 0 holds the headers and data row j goes
    ''' to grid row j+1, so a table with 5 rows gives a 6-row grid. Widths come from each column's
    ''' PrintWidth, and numeric or date columns are right-aligned.
    ''' </summary>
    Public Sub A3nx5laCkZcMXMfiS(ByVal e As Foxtable.ControlEventArgs)
        Dim pd As New PrintDoc
        Dim rt As New RenderTable
        Dim t As Table = Tables("基础档案_权限目录")
        Dim colname() As String
        ReDim colname(2)
        colname(0) = "分组"
        colname(1) = "模块"
        colname(2) = "权限"
        rt.Width = "Auto"
        rt.SplitHorzBehavior = SplitBehaviorEnum.SplitIfNeeded
        rt.Style.Font = t.Font
        For i As Integer = 0 To colname.Length - 1
            rt.Cells(0, i).Text = colname(i)
            rt.Cells(0, i).Style.TextAlignHorz = AlignHorzEnum.Center
            rt.Cols(i).Width = t.Cols(colname(i)).PrintWidth
            If t.Cols(colname(i)).IsNumeric OrElse t.Cols(colname(i)).IsDate Then
                rt.Cols(i).Style.TextAlignHorz = AlignHorzEnum.Right
            End If
            ' Fills column i for every data row, offset by one to stay below the header.
            For j As Integer = 0 To t.Rows.Count - 1
                rt.Cells(j + 1, i).Text = t.Rows(j).Item(colname(i))
            Next
        Next
        rt.Style.GridLines.All = New LineDef(Color.Gray)
        rt.CellStyle.Spacing.All = 0.5
        rt.Rows(0).Style.TextAlignHorz = AlignHorzEnum.Center
        ' Marks grid row 0 as a header that repeats on every page when the table splits.
        rt.RowGroups(0, 1).Header = TableHeaderEnum.All
        pd.Body.Children.Add(rt)
        pd.Preview()
    End Sub

    ''' <summary>
    ''' Loads only active non-sales staff into Table3. If Table1 has a current class, it loads that
    ''' class's attendees into Table2 and hides them from Table3.
    ''' </summary>
    Public Sub AE8fDzmywsslpIBao(ByVal e As Foxtable.FormEventArgs)
        Tables(e.Form.Name & "_Table3").DataTable.LoadFilter = "雇佣状态 ='在职' and 职员身份 = '非销售'"
        Tables(e.Form.Name & "_Table3").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Sort = "培训时间 desc"
        DataTables(e.Form.Name & "_Table1").AddUserStyle("已确认", Color.Lime, Color.Black)
        If Not Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            Dim classid As Integer = Tables(e.Form.Name & "_Table1").Current("id")
            Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "classId =" & classid
            Tables(e.Form.Name & "_Table2").DataTable.Load()
            ' GetComboListString joins distinct values with "|". The replace turns "A|B" into
            ' "A','B", and the surrounding quotes make it ('A','B').
            Dim listcode As String = Tables(e.Form.Name & "_Table2").DataTable.GetComboListString("员工编号")
            Tables(e.Form.Name & "_Table3").Filter = "员工编号 not in ('" & listcode.Replace("|", "','") & "')"
        End If
    End Sub


    Public Sub AWtNpa8PcEPxtbYDk(ByVal e As Foxtable.ControlEventArgs)
        ' Empty text restores an always-true filter. Any other text matches as a substring of
        ' either column, with single quotes doubled so a name like O'Neil stays literal.
        If e.Sender.Text = "" Then
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        Else
            Tables(e.Form.Name & "_Table1").Filter = "医院 like '%" & e.Sender.Text.Replace("'", "''") & "%' or 科室 like '%" & e.Sender.Text.Replace("'", "''") & "%' "
        End If
    End Sub

    Public Sub AacMOt3rXJyYJfyPf(ByVal e As Foxtable.FormEventArgs)

        e.Form.Controls("status").text = Vars("窗口传递参数文本")
    End Sub

    ''' <summary>
    ''' Sets the refresh flag only on whichever of the two forms is open.
    ''' </summary>
    Public Sub AyL4rfwzISEKRAITs(ByVal e As Foxtable.FormEventArgs)
        If Forms("物料管理_我的领料单列表").Opened Then
            Forms("物料管理_我的领料单列表").Controls("刷新行").value = 1
        End If
        If Forms("仓库管理_库存管理").Opened Then
            Forms("仓库管理_库存管理").Controls("刷新行").value = 1
        End If
    End Sub

    Public Sub AYc7Iw1Su4BHNrvFJ(ByVal e As Foxtable.ControlEventArgs)
        ' Static keeps the previous event time across calls. On the first call LastD is Date's
        ' default value, so the interval is huge.
        Static LastD As Date
        Dim Ts As TimeSpan = Date.Now - LastD
        LastD = Date.Now
        If Ts.TotalMilliseconds < 1000 Then

        End If
    End Sub

    ''' <summary>
    ''' The entries are set before Show so the edit form can read the "0" flag and which form opened
    ''' it.
    ''' </summary>
    Public Sub AkoGszXNkbUMgVe5p(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数文本") = "0"
        Vars("传递窗口名称") = e.Form.Name
        Forms("固定资产管理_存放位置管理_编辑").Show()
    End Sub

    Public Sub ALBZwe0oasgRQiVjl(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Table = Tables("销售纯销表")
        Forms("进度条").Open()
        ' The bar's maximum equals the row count, so it reaches full after the last row.
        Dim p As ProgressBar = Forms("进度条").Controls("ProgressBar1")
        p.Maximum = dt.Rows.Count
        p.Minimum = 0
        p.Value = 0

        For Each dr As Row In dt.Rows
            p.Value += 1
            ' Runs the function once per row with that row's 三级分销 value. The title shows progress
            ' as "count|value".
            Functions("进销存通过三级分销创建库存点").Execute(dr("三级分销"))
            Forms("进度条").Text = CInt(p.Value) & "|" & dr("三级分销")
        Next
        Forms("进度条").Close()
    End Sub

    Public Sub AHJKJHohsV8Ot2fvq(ByVal e As Foxtable.ControlEventArgs)
        Vars("通用模块_传递窗口名称") = "代表管理_考勤通报管理"
        ' Source and target field lists are "|"-separated and pair up by position.
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名|部门名称|公司邮箱"
        Vars("通用模块_传递控件接收字段") = "员工编号|员工姓名|部门名称|公司邮箱"
        Forms("代表管理_通报管理_选择人员").Open()
    End Sub

    Public Sub Al52rT8UvsFwfLSoy(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_进销存").Show()
    End Sub

    Public Sub AU9Q4hMQJxK1RhDlE(ByVal e As Foxtable.ControlEventArgs)
        Vars("编辑器校验") = 1
    End Sub

    Public Sub A3SWnh50NK0K2ystS(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数文本") = "新增"
        Forms("实验记录本_总库_新增编辑").Show()
    End Sub

    Public Sub AudE2hu7vDmXC9Wob(ByVal e As Foxtable.ControlEventArgs)
        ' Code prefixes of length 2, 4, 6 and 8 fill successive levels and clear deeper ones. For
        ' example, "110105" fills 国, 省 and 市 from "11", "1101" and "110105" and blanks 县. Any
        ' other length leaves the controls unchanged.
        If e.Sender.text.length = 2 Then
            e.Form.Controls("国").text = RegionName(e.sender.text.Substring(0, 2))
            e.Form.Controls("省").text = ""
            e.Form.Controls("市").text = ""
            e.Form.Controls("县").text = ""
        ElseIf e.Sender.text.length = 4 Then
            e.Form.Controls("国").text = RegionName(e.sender.text.Substring(0, 2))
            e.Form.Controls("省").text = RegionName(e.sender.text.Substring(0, 4))
            e.Form.Controls("市").text = ""
            e.Form.Controls("县").text = ""
        ElseIf e.Sender.text.length = 6 Then
            e.Form.Controls("国").text = RegionName(e.sender.text.Substring(0, 2))
            e.Form.Controls("省").text = RegionName(e.sender.text.Substring(0, 4))
            e.Form.Controls("市").text = RegionName(e.sender.text.Substring(0, 6))
            e.Form.Controls("县").text = ""
        ElseIf e.Sender.text.length = 8 Then
            e.Form.Controls("国").text = RegionName(e.sender.text.Substring(0, 2))
            e.Form.Controls("省").text = RegionName(e.sender.text.Substring(0, 4))
            e.Form.Controls("市").text = RegionName(e.sender.text.Substring(0, 6))
            e.Form.Controls("县").text = RegionName(e.sender.text.Substring(0, 8))
        End If
    End Sub

    Public Sub AGd2g0T4UnY63FuU6(ByVal e As Foxtable.ControlEventArgs)
        Functions("打开窗口通用方法").Execute("薪资模块_数据导入", 1)
    End Sub

    Public Sub ArVSqIopRToPrQERS(ByVal e As Foxtable.ControlEventArgs)
        ' Reverts unsaved edits to the current row before the form closes.
        Tables("直销系统_快递管理").Current.Reject()
        e.Form.Close()
    End Sub

    Public Sub AuuEoW7CEFJcdTpc4(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("id").value = Vars("窗口传递参数数字")
    End Sub

    Public Sub ADoI45L8HzYlSPMxW(ByVal e As Foxtable.ControlEventArgs)
        ' Copies 份数 into 在档份数 on the current row.
        Tables("行政模块_档案管理_table5").Current("在档份数") = Tables("行政模块_档案管理_table5").Current("份数")
    End Sub

    Public Sub ATULmXWaVsc9PD5yz(ByVal e As Foxtable.ControlEventArgs)
        ' Runs button13's click handler as if the user pressed it.
        e.Form.Controls("button13").performClick()
    End Sub


End Module
