Option Compare Text

Imports System.Drawing
Imports Foxtable

''' <summary>
''' Handles events for a work-log table: it draws a weekday label in date cells, sorts the table
''' once it loads, styles the current row and opens an edit form on double-click. AfterLoad names
''' the table directly, while CurrentChanged builds the name from the form, so both reach the same
''' table only when the form is named 个人模块_工作日志. DoubleClick passes the chosen row to the edit form
''' through the shared Vars collection.
''' </summary>
Public Module UserCode

    Public Sub DrawCell(ByVal e As DrawCellEventArgs)
        '加在此行之后的代码将被全部被替换掉，加在此行之前的代码不会被替换掉，更新模板代码时请不要删除此行，此行之上的代码不要改动
        If e.Col.Name = "日期" Then
            '如果是日期列的，则进行绘制
            Select Case e.Row(e.Col.Name).DayOfWeek
                ' DayOfWeek counts Sunday as 0 and Saturday as 6, so Case 0 below is Sunday and
                ' Cases 1 to 5 are weekdays.
                Case 1 '判断时间
                    ' Each case draws its label 75 units right of and 3 below the point e.X, e.Y,
                    ' on top of the cell's own contents, with a new 9-point font.
                    Dim fnt As New Font("微软雅黑", 9)
                    Dim str As String = "周一"
                    '指定绘制的区域和内容，重新绘制单元格
                    e.Graphics.DrawString(str, fnt, Brushes.Green, e.X + 75, e.Y + 3)
                    ' A new font is built for every date cell each time it is painted, so each one
                    ' is disposed right after drawing to release its handle.
                    fnt.Dispose()
                Case 2
                    Dim fnt As New Font("微软雅黑", 9)
                    Dim str As String = "周二"
                    '指定绘制的区域和内容，重新绘制单元格
                    e.Graphics.DrawString(str, fnt, Brushes.Green, e.X + 75, e.Y + 3)
                    fnt.Dispose()
                Case 3
                    Dim fnt As New Font("微软雅黑", 9)
                    Dim str As String = "周三"
                    '指定绘制的区域和内容，重新绘制单元格
                    e.Graphics.DrawString(str, fnt, Brushes.Green, e.X + 75, e.Y + 3)
                    fnt.Dispose()
                Case 4
                    Dim fnt As New Font("微软雅黑", 9)
                    Dim str As String = "周四"
                    '指定绘制的区域和内容，重新绘制单元格
                    e.Graphics.DrawString(str, fnt, Brushes.Green, e.X + 75, e.Y + 3)
                    fnt.Dispose()
                Case 5
                    Dim fnt As New Font("微软雅黑", 9)
                    Dim str As String = "周五"
                    '指定绘制的区域和内容，重新绘制单元格
                    e.Graphics.DrawString(str, fnt, Brushes.Green, e.X + 75, e.Y + 3)
                    fnt.Dispose()
                ' Saturday and Sunday use red and weekdays use green, which makes weekends stand
                ' out.
                Case 6
                    Dim fnt As New Font("微软雅黑", 9)
                    Dim str As String = "周六"
                    '指定绘制的区域和内容，重新绘制单元格
                    e.Graphics.DrawString(str, fnt, Brushes.Red, e.X + 75, e.Y + 3)
                    fnt.Dispose()
                Case 0
                    Dim fnt As New Font("微软雅黑", 9)
                    Dim str As String = "周日"
                    '指定绘制的区域和内容，重新绘制单元格
                    e.Graphics.DrawString(str, fnt, Brushes.Red, e.X + 75, e.Y + 3)
                    fnt.Dispose()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A descending sort puts the newest date first in table2.
    ''' </summary>
    Public Sub AfterLoad(ByVal e As LoadEventArgs)
        '加在此行之后的代码将被全部被替换掉，加在此行之前的代码不会被替换掉，更新模板代码时请不要删除此行，此行之上的代码不要改动
        Tables("个人模块_工作日志_table2").Sort = "日期 desc" '表2排序
    End Sub

    Public Sub CurrentChanged(ByVal e As TableEventArgs)
        '加在此行之后的代码将被全部被替换掉，加在此行之前的代码不会被替换掉，更新模板代码时请不要删除此行，此行之上的代码不要改动
        Tables(e.Form.Name & "_table2").DataTable.SysStyles("CurrentRow").BackColor = Color.SkyBlue '行选中颜色
        Tables(e.Form.Name & "_table2").ListMode = True  '列表模式
    End Sub

    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        '加在此行之后的代码将被全部被替换掉，加在此行之前的代码不会被替换掉，更新模板代码时请不要删除此行，此行之上的代码不要改动
        Vars("窗口传递参数数字") = e.Row("_Identify") '参数传递
        Forms("个人模块_工作日志_编辑日志").Open() '打开窗口
    End Sub

End Module
