' Event handlers for several forms, all reaching the wider application through e.Form and
' OO_00oOO. The largest handler builds a printable per-person recruitment report for a date range.
' It loads candidate rows once, counts them in memory for the phone-screening half and the
' video-interview half, and previews the table. The other handlers open forms with a parameter or
' a permission check, export a table to Excel, block rapid double clicks, move a row down by
' swapping its qOrder with the next row, and trigger an import button. Option Compare Text makes
' string comparisons here case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Event
Imports System.Drawing.Printing
Imports C1.C1Excel
Imports C1.C1Preview
Imports System.Web
Imports System.Text.RegularExpressions
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Namespace Foxtable
Partial Public Module UserCode
    ''' <summary>
    ''' Builds one table row per phone communicator between the two picked dates, fills each row
    ''' from a per-person dictionary of counts and percentages, then shows a print preview.
    ''' </summary>
    Public Sub AI9DNXfQTjg2HUtO9(ByVal e As Foxtable.ControlEventArgs)
        ' Both dates go into the title and, as text, into every SQL date range, so they must
        ' convert to a form the database accepts.
        Dim FirstDate As Date = e.Form.Controls("DateTimePicker1").value
        Dim SecondDate As Date = e.Form.Controls("DateTimePicker2").value

        Dim pd As New PrintDoc
        pd.PageSetting.TopMargin = 5
        pd.PageSetting.LeftMargin = 5
        pd.PageSetting.RightMargin = 5
        pd.PageSetting.BottomMargin = 5

        Dim rt0 As New RenderText
        rt0.Text = "网络招聘报表 " & FirstDate & " - " & SecondDate
        rt0.Width = 100
        rt0.Height = 15
        rt0.Style.Spacing.All = 2
        rt0.Style.TextAlignHorz = AlignHorzEnum.Center
        rt0.Style.TextAlignVert = AlignVertEnum.Center
        pd.Body.Children.Add(rt0)

        Dim i As Integer
        ' The two arrays are parallel and hold 29 entries each, 16 for the phone group and 13 for
        ' the video group. Header text at column i+1 belongs to the dictionary key Column2(i), so
        ' adding a metric means adding it to both arrays at the same position.
        Dim Column1 As String() = {"电话简历", "进入视频面试", "电话合适比率", "爽约人数", "爽约比率", "录用", "录用比率", "脱落", "脱落比率", "参加培训", "通过培训", "正式上岗", "入职满三个月人数", "入职满三个月比率", "参加培训/录用", "电话招聘效率", "视频面试", "录用", "录用比率", "拒offer", "脱落", "脱落比率", "参加培训", "通过培训", "正式上岗", "入职满三个月人数", "入职满三个月比率", "参加培训/录用", "视频面试效率"}
        Dim Column2 As String() = {"电话简历1", "进入视频面试1", "电话合适比率1", "爽约1", "爽约比率1", "录用1", "录用比率1", "脱落1", "脱落比率1", "参加培训1", "通过培训1", "正式上岗1", "入职满三个月人数1", "入职满三个月比率1", "参加培训/录用1", "电话招聘效率1", "视频面试2", "录用2", "录用比率2", "拒offer2", "脱落2", "脱落比率2", "参加培训2", "通过培训2", "正式上岗2", "入职满三个月人数2", "入职满三个月比率2", "参加培训/录用2", "视频面试效率2"}

        Dim RenderTable1 As New RenderTable
        pd.Body.Children.Add(RenderTable1)
        RenderTable1.Style.GridLines.All = New LineDef(0.01, System.Drawing.Color.Gray)

        RenderTable1.CellStyle.Spacing.All = 1
        RenderTable1.Style.FontSize = 7
        RenderTable1.Style.Padding.All = 1

        ' Row 0 holds the group titles. Spanning 16 and 13 columns from columns 1 and 17 covers
        ' columns 1 to 29, matching the 29 metric columns.
        RenderTable1.Cells(0, 1).Text = "电话面试情况"
        RenderTable1.Cells(0, 17).Text = "视频面试情况"
        RenderTable1.Cells(0, 1).SpanCols = 16
        RenderTable1.Cells(0, 17).SpanCols = 13

        RenderTable1.Cells(0, 0).Text = "姓名"
        ' Column 0 holds the person's name, so its header covers both header rows.
        RenderTable1.Cells(0, 0).SpanRows = 2

        i = 1
        For Each str As String In Column1
            RenderTable1.Cells(1, i).Text = str
            i += 1
        Next
        ' The first two rows form the header group that takes the shaded, centered style.
        RenderTable1.RowGroups(0, 2).Header = TableHeaderEnum.All
        RenderTable1.RowGroups(0, 2).Style.BackColor = Color.FromArgb(255, 248, 248, 248)
        RenderTable1.RowGroups(0, 2).Style.TextAlignHorz = AlignHorzEnum.Center
        RenderTable1.RowGroups(0, 2).Style.TextAlignVert = AlignVertEnum.Center

        Dim cmd As SQLCommand
        cmd = New SQLCommand
        cmd.ConnectionName = "hrnew"

        Dim NewNumCount As DataTable = Nothing

        ' This query only decides which people get rows and in what order, largest count first. It
        ' matches only 医药代表, while the detail lists below also include 营销管培生, so someone who
        ' handled only 营销管培生 gets no row.
        cmd.CommandText = "SELECT DISTINCT 电话沟通人, count(*) as c From {V招聘模块_招聘人才库} where 职位 = '医药代表' and 沟通日期 between '" & FirstDate & "' And '" & SecondDate & "' group by 电话沟通人 order by c desc"
        NewNumCount = cmd.ExecuteReader()


        ' Loaded once and filtered in memory for each person, which avoids a query per metric.
        ' This list is limited by 沟通日期.
        cmd.CommandText = "Select * From {V招聘模块_招聘人才库} where (职位 = '医药代表' or 职位 = '营销管培生' ) and 沟通日期 between '" & FirstDate & "' And '" & SecondDate & "'"
        Dim NewList As DataTable
        NewList = cmd.ExecuteReader()

        ' The video half uses 面试日期 as its range and matches 视频负责人 against the same person's name.
        cmd.CommandText = "Select * From {V招聘模块_招聘人才库} where (职位 = '医药代表' or 职位 = '营销管培生' )  and 面试日期 between '" & FirstDate & "' And '" & SecondDate & "'"
        Dim NewListVideo As DataTable
        NewListVideo = cmd.ExecuteReader()

        ' Maps each Column2 key to cell text. Add throws on a duplicate key, so the dictionary
        ' must be cleared before the next person.
        Dim NewDict As New Dictionary(Of String, String)

        If NewNumCount.DataRows.Count > 0 Then
            Dim Row As Integer = 2
            For Each dr As DataRow In NewNumCount.DataRows

                RenderTable1.Cells(Row, 0).Text = dr.Item("电话沟通人")

                ' Every phone metric shares this base filter, the person plus a 简历来源 that is
                ' neither 校园招聘 nor 校招, so each later count is a subset of 电话简历1.
                NewDict.Add("电话简历1", NewList.Select("[电话沟通人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招'").Count)
                NewDict.Add("进入视频面试1", NewList.Select("[电话沟通人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [状态]>=5").Count)
                NewDict.Add("录用1", NewList.Select("[电话沟通人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [状态] >=10 ").Count)
                NewDict.Add("脱落1", NewList.Select("[电话沟通人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [状态] = 20 and [节点统计_已面试待通知] is not null and [节点统计_德清培训中] is null").Count)
                NewDict.Add("参加培训1", NewList.Select("[电话沟通人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and ([节点统计_预上岗] is not null or 节点统计_德清培训中 is not null or [节点统计_在上海学习] is not null) ").Count)
                NewDict.Add("通过培训1", NewList.Select("[电话沟通人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and ([节点统计_培训后待上岗] is not null or [节点统计_预上岗] is not null or [节点统计_在上海学习] is not null)").Count)
                NewDict.Add("正式上岗1", NewList.Select("[电话沟通人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [节点统计_正式上岗] is not null ").Count)
                ' The three-months-ago date is embedded as a literal and compared against 预计到岗时间
                ' inside the filter expression.
                NewDict.Add("入职满三个月人数1", NewList.Select("[电话沟通人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [节点统计_正式上岗] is not null and '" & System.DateTime.Today.AddMonths(-3).Date & "' > [预计到岗时间]").Count)

                NewDict.Add("爽约1", NewList.Select("[电话沟通人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [状态] = 26").Count)

                ' The no-show rate's denominator is rows with 状态 of 4 or more. Checking it for
                ' zero first avoids a division by zero.
                If NewList.Select("[电话沟通人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [状态]>=4 ").Count = 0 Then
                    NewDict.Add("爽约比率1", 0)
                Else
                    ' Example: 2 no-shows out of 8 qualifying rows gives 0.25, which Format shows
                    ' as "25.00%".
                    NewDict.Add("爽约比率1", Format(CInt(NewDict.Item("爽约1")) / NewList.Select("[电话沟通人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [状态]>=4").Count, "percent"))
                End If

                ' Values are stored as strings, so this comparison converts back to a number. The
                ' zero branch stores 0, which becomes "0".
                If NewDict.Item("电话简历1") = 0 Then
                    NewDict.Add("电话合适比率1", 0)
                    NewDict.Add("录用比率1", 0)
                    NewDict.Add("脱落比率1", 0)
                    NewDict.Add("入职满三个月比率1", 0)
                Else
                    NewDict.Add("电话合适比率1", Format(CInt(NewDict.Item("进入视频面试1")) / CInt(NewDict.Item("电话简历1")), "Percent"))
                    NewDict.Add("录用比率1", Format(CInt(NewDict.Item("录用1")) / CInt(NewDict.Item("电话简历1")), "Percent"))
                    ' The drop-out and three-month rates divide by 录用1, so they need their own
                    ' zero guard even when 电话简历1 is nonzero.
                    If NewDict.Item("录用1") = "0" Then
                        NewDict.Add("脱落比率1", 0)
                        NewDict.Add("入职满三个月比率1", 0)
                    Else
                        NewDict.Add("脱落比率1", Format(CInt(NewDict.Item("脱落1")) / CInt(NewDict.Item("录用1")), "Percent"))
                        NewDict.Add("入职满三个月比率1", Format(CInt(NewDict.Item("入职满三个月人数1")) / CInt(NewDict.Item("录用1")), "Percent"))
                    End If
                End If

                If NewDict.Item("录用1") = "0" Then
                    NewDict.Add("参加培训/录用1", 0)
                    NewDict.Add("电话招聘效率1", 0)
                Else
                    NewDict.Add("参加培训/录用1", Format(CInt(NewDict.Item("参加培训1")) / CInt(NewDict.Item("录用1")), "Percent"))
                    ' This divides by 电话简历1. That value is at least 录用1, which is nonzero in this
                    ' branch, so the division is safe.
                    NewDict.Add("电话招聘效率1", Format(CInt(NewDict.Item("参加培训1")) / CInt(NewDict.Item("电话简历1")), "Percent"))
                End If
                '2
                NewDict.Add("视频面试2", NewListVideo.Select("[视频负责人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招'").Count)
                NewDict.Add("录用2", NewListVideo.Select("[视频负责人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [状态]>=10 ").Count)

                ' Unlike the other video counts, this filter excludes only 校园招聘.
                NewDict.Add("拒offer2", NewListVideo.Select("[视频负责人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and  [状态] = 23 ").Count)
                NewDict.Add("脱落2", NewListVideo.Select("[视频负责人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [状态]=20 and [节点统计_已面试待通知] is not null and [节点统计_德清培训中] is null").Count)
                NewDict.Add("参加培训2", NewListVideo.Select("[视频负责人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and ([节点统计_预上岗] is not null or 节点统计_德清培训中 is not null or [节点统计_在上海学习] is not null) ").Count)
                NewDict.Add("通过培训2", NewListVideo.Select("[视频负责人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and ([节点统计_培训后待上岗] is not null or [节点统计_预上岗] is not null or [节点统计_在上海学习] is not null) ").Count)
                NewDict.Add("正式上岗2", NewListVideo.Select("[视频负责人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [节点统计_正式上岗] is not null ").Count)
                NewDict.Add("入职满三个月人数2", NewListVideo.Select("[视频负责人]='" & dr.Item("电话沟通人") & "' and [简历来源] <> '校园招聘' and [简历来源] <> '校招' and [节点统计_正式上岗] is not null and '" & System.DateTime.Today.AddMonths(-3).Date & "' > [预计到岗时间]").Count)

                ' On the video side, the drop-out and three-month rates divide by 视频面试2, not by
                ' the hire count.
                If NewDict.Item("视频面试2") <> "0" Then
                    NewDict.Add("录用比率2", Format(CInt(NewDict.Item("录用2")) / CInt(NewDict.Item("视频面试2")), "Percent"))
                    NewDict.Add("脱落比率2", Format(CInt(NewDict.Item("脱落2")) / CInt(NewDict.Item("视频面试2")), "Percent"))
                    NewDict.Add("入职满三个月比率2", Format(CInt(NewDict.Item("入职满三个月人数2")) / CInt(NewDict.Item("视频面试2")), "Percent"))
                Else
                    NewDict.Add("录用比率2", 0)
                    NewDict.Add("脱落比率2", 0)
                    NewDict.Add("入职满三个月比率2", 0)
                End If

                If NewDict.Item("录用2") = "0" Then
                    NewDict.Add("参加培训/录用2", 0)
                    NewDict.Add("视频面试效率2", 0)
                Else
                    NewDict.Add("参加培训/录用2", Format(CInt(NewDict.Item("参加培训2")) / CInt(NewDict.Item("录用2")), "Percent"))
                    ' 录用2 is a subset of 视频面试2 under the same base filter, so 视频面试2 is nonzero
                    ' whenever this branch runs.
                    NewDict.Add("视频面试效率2", Format(CInt(NewDict.Item("参加培训2")) / CInt(NewDict.Item("视频面试2")), "Percent"))
                End If

                ' Column 0 already holds the name, so metric i goes to column i+1. The shared i
                ' counter is reused here.
                For i = 0 To Column2.Length - 1
                    RenderTable1.Cells(Row, i + 1).Text = NewDict(Column2(i))
                Next
                ' Clearing lets the next person Add the same keys without a duplicate-key error.
                NewDict.Clear()
                Row = Row + 1
            Next
        End If

        pd.Preview()

    End Sub

    Public Sub Az0mgSvmpWvVZBmYS(ByVal e As Foxtable.ControlEventArgs)
        ' The variable is set before Show so that the opened form can read it.
        OO_00oOO.Vars.Var("窗口传递参数文本") = "销售"
        OO_00oOO.Forms("假期管理_年假管理").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub A6Fxji8S5IcjLJqvp(ByVal e As Foxtable.ControlEventArgs)
        Dim f As New SaveFileDialog
        f.Filter = "Excel|*.xls"
        If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim a As New Exporter
            ' The exported table is the form's own table, named after the form with "_Table1"
            ' appended.
            a.SourceTableName = e.Form.Name & "_Table1"
            '不用改
            a.Format = "Excel"
            '修改为需要导出的列名，用逗号隔开，不要有空格，需导出的列有几个就写上几个字段名，但是最好和表格列排列顺序一致
            a.Fields = "架构,员工姓名,员工编号"
            '不用改
            a.Filter = ""
            '修改导出文件的路径
            a.FilePath = f.FileName
            ' Export runs only after the user confirms a file name.
            a.Export()
            MessageBox.Show("导出完成!")
        End If
    End Sub

    Public Sub ANPn1zdy21mzd23h8(ByVal e As Foxtable.FormEventArgs)
        ' Passes the form's table name so the shared function can replace the column headers.
        OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Public Sub AuHlV20fdo91P1vcg(ByVal e As Foxtable.ControlEventArgs)
        '------ 防止按钮连续点击自定义代码开始 ------
        Static dtLastDoubleTime As Date
        ' The static value persists across clicks. On the first click it still holds its default,
        ' so the interval is huge and the click passes.
        Dim dtInterval As TimeSpan = Date.Now - dtLastDoubleTime
        ' The time is updated before the check, so a stream of clicks each under 500 ms apart
        ' keeps being ignored.
        dtLastDoubleTime = Date.Now
        If dtInterval.TotalMilliseconds < 500 Then
            Exit Sub
        End If
        '------ 防止按钮连续点击自定义代码结束 ------

        '请在"'==="下面，"'==="上面插入按钮的单击事件代码，否则切换相应视图后自定义代码将被清除
        '============
        OO_00oOO.Functions.Execute("打开窗口通用方法", "系统_账号密码管理_变更管理人", 1)
    End Sub
    ''' <summary>
    ''' Moves the selected row down one place by swapping its qOrder with the next row. This assumes
    ''' neighbouring rows differ by exactly 1, as in the example of 3 and 4 becoming 4 and 3.
    ''' </summary>
    Public Sub A8LXTY91zpzELc6Wo(ByVal e As Foxtable.ControlEventArgs)
        Dim sTableName As String = e.Form.Name & "_Table1"
        Dim t As Table = OO_00oOO.Tables.Item(sTableName)
        Dim sNum As Integer
        If t.Current Is Nothing Then
            MsgBox("未选中行")
        Else
            ' The last row has no row below to swap with.
            If t.Current.Index = t.Rows.Count - 1 Then
                MsgBox("该行已经是最下层了")
            Else
                sNum = t.Current.Index

                t.Current.Item("qOrder") = t.Current.Item("qOrder") + 1
                ' The current row's value was already incremented, so subtracting 1 gives the next
                ' row the current row's original value.
                t.Rows(sNum + 1).Item("qOrder") = t.Current.Item("qOrder") - 1

                t.Sort = "qOrder"

                ' After re-sorting, the moved row sits at the next index, so selecting that index
                ' keeps it highlighted.
                t.Select(sNum + 1, 0)

            End If
        End If
    End Sub

    Public Sub A7yxXW5WgMALoAwd9(ByVal e As Foxtable.ControlEventArgs)
        ' The permission function's result decides access. The empty Then branch falls through to
        ' open the form.
        If OO_00oOO.Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then

        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        OO_00oOO.Forms("薪资模块_导入社保公积金基数调整").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub Awc177QZqiWpmmIcv(ByVal e As Foxtable.ControlEventArgs)
        ' Clicking the import control first, then setting the caption from the clicked control's
        ' text, titles the window after that data type.
        e.Form.Controls("引入表格").performClick()
        e.Form.Text = "导入" & e.Sender.text & "数据"
    End Sub

End Module
End Namespace
