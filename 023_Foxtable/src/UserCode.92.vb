' Event handlers for Foxtable forms and controls. Several of them find their grid through the
' convention of the form name plus "_Table1". They compute and show form values, open, close and
' preload forms, and filter and load table rows. Others build a printable table preview, copy the
' current bank-card row into controls and lock them, and check an outbound stock quantity before
' writing a child-table row. Option Compare Text makes string comparisons in this module, such as
' the checks against "", ignore case.
Option Compare Text

Imports System.Web
Imports AesForJwm
Imports Foxtable
Imports Foxtable.OO_00oOO


Partial Public Module UserCode
    ''' <summary>
    ''' Adds the sender's value, read as an increase, to the amount control and writes the sum to
    ''' realAmount. For example, amount 100 and increase 15 give 115.
    ''' </summary>
    Public Sub A1WwVUyWQXnwUWr3A(ByVal e As Foxtable.ControlEventArgs)
        Dim increase As Decimal = e.Sender.Value
        Dim amount As Decimal = e.Form.Controls("amount").Value
        Dim realAmount As Decimal = amount + increase
        e.Form.Controls("realAmount").Value = realAmount

    End Sub

    ''' <summary>
    ''' Shows a fixed explanatory tooltip for 1500 milliseconds, telling the user that the value is
    ''' calculated automatically.
    ''' </summary>
    Public Sub ArLzkBOTqtz4mkFX8(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ShowToolTip("该数据自动计算,为当年计划数同比上年计划数增长率", 1500)
    End Sub

    Public Sub AfHssYlAsYh2gENfC(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AVI78YtqF9zazuc6g(ByVal e As Foxtable.FormEventArgs)
        '打开页面按钮点击事件
        e.Form.Controls("button1").performClick()
    End Sub

    ''' <summary>
    ''' The Current check means nothing is deleted when the grid has no selected row.
    ''' </summary>
    Public Sub Ak8kzOViDQ4875psW(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table
        tb = Tables(e.Form.Name & "_table1")
        If tb.Current IsNot Nothing Then
            tb.Current.Delete()
        End If
    End Sub

    Public Sub A8LXgSTUoWMFuHDLO(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Puts the form into edit mode: the three text boxes and the save and cancel buttons become
    ''' usable, and the edit-mode button is disabled so it cannot be pressed twice.
    ''' </summary>
    Public Sub AsIzTFq3xg7faXESf(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("TextBox5").Enabled = True
        e.Form.Controls("TextBox6").Enabled = True
        e.Form.Controls("TextBox7").Enabled = True
        e.Form.Controls("按钮保存编辑").Enabled = True
        e.Form.Controls("按钮取消").Enabled = True
        e.Form.Controls("按钮编辑模式").Enabled = False
    End Sub

    ''' <summary>
    ''' Reject discards the current row's unsaved changes before the form closes, so cancelling
    ''' leaves the row as it was stored.
    ''' </summary>
    Public Sub AcFXSE8ghevPyRskS(ByVal e As Foxtable.ControlEventArgs)
        Tables("销售模块_市场管理_Table4").Current.Reject()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Runs Button1's click handler first, then passes this form's table name to a named user
    ''' function.
    ''' </summary>
    Public Sub AClTmygRT9FjwZ9dx(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("Button1").PerformClick
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    ''' <summary>
    ''' Builds a print preview from three columns of the organisation table. Row 0 holds the
    ''' headers, and source row j goes to preview row j+1, so 10 data rows give 11 preview rows.
    ''' </summary>
    Public Sub A9jDGznGgKevYHMBD(ByVal e As Foxtable.ControlEventArgs)
        Dim doc As New PrintDoc

        '创建输出对象
        Dim rt As New C1.C1Preview.RenderTable

        Dim tb As Table = Tables("基础档案_组织架构")

        Dim cols() As String = {"部门代码", "部门名称", "使用"}

        ' 表格宽度自动
        rt.Width = "Auto"
        ' 允许分页
        rt.SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded

        ' 设置字体
        rt.Style.Font = tb.Font

        ' 输出表头
        For i As Integer = 0 To cols.Length - 1
            rt.Cells(0, i).Text = cols(i)
            rt.Cells(0, i).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
            ' Each preview column takes its width from the source column's PrintWidth, so the
            ' preview follows the table's print layout.
            rt.Cols(i).Width = tb.Cols(cols(i)).PrintWidth

            ' 数字、日期列靠右
            If tb.Cols(cols(i)).IsNumeric OrElse tb.Cols(cols(i)).IsDate Then rt.Cols(i).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right

            For j As Integer = 0 To tb.Rows.Count - 1
                ' Every cell is filled from the matching source column, so the preview rows keep
                ' the order of the table's rows.
                rt.Cells(j + 1, i).Text = tb.Rows(j).Item(cols(i))
            Next
        Next


        ' 设置表格线条
        rt.Style.GridLines.All = New C1.C1Preview.LineDef(System.Drawing.Color.Gray)
        ' 设置单元格内边距
        rt.CellStyle.Spacing.All = 0.5

        ' 设置第一行样式, 每页都重复第一行
        rt.Rows(0).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
        ' RowGroups(0, 1) marks the single header row as a header to repeat on every page when the
        ' table splits.
        rt.RowGroups(0, 1).Header = C1.C1Preview.TableHeaderEnum.All

        ' 添加到文档中
        doc.Body.Children.Add(rt)
        ' 预览
        doc.Preview

    End Sub

    Public Sub ALzb726UJl38GJsRl(ByVal e As Foxtable.ControlEventArgs)
        Forms("劳资模块_人员档案_基本信息审核").Show()
    End Sub

    ''' <summary>
    ''' Combines up to two conditions with "and". When both inputs are empty, the filter becomes an
    ''' empty string.
    ''' </summary>
    Public Sub Auc1664f6OijgeJsa(ByVal e As Foxtable.ControlEventArgs)
        '名称
        Dim matchName As String = e.Form.Controls("textbox1").text.trim

        Dim filters As New List(Of String)

        If matchName <> "" Then
            Dim fields() As String = {"matchName", "province", "city"}
            Dim tmps As New List(Of String)
            For Each field As String In fields
                ' Doubling single quotes keeps the keyword inside its quoted literal. The three
                ' like clauses are joined with Or, so a match in any field passes; for example,
                ' "Bei" gives matchName like '%Bei%' Or province like '%Bei%' Or city like
                ' '%Bei%'.
                tmps.Add(field & " like '%" & matchName.Replace("'", "''") & "%'")
            Next
            filters.Add("(" & String.Join(" Or ", tmps.ToArray) & ")")
        End If

        Dim s1 As String = e.Form.Controls("status").text
        If s1 <> "" Then
            ' Turns comma-separated status text into an in list; for example, "A,B" becomes status
            ' in ('A','B').
            filters.Add("status in ('" & s1.Replace(",", "','") & "')")
        End If

        Tables(e.Form.Name & "_Table1").Filter = String.Join(" and ", filters.ToArray)
    End Sub

    Public Sub ApDvG5DmqXs8uCwZl(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub AgAd00sRfl2Q6Mofj(ByVal e As Foxtable.ControlEventArgs)
        ' Reads the distinct 录入 values from the view through the "hrnew" connection and uses them
        ' as the sender's drop-down choices.
        Dim sqlc As New SQLCommand
        sqlc.ConnectionName = "hrnew"
        sqlc.CommandText = "Select distinct 录入 from V招聘模块_招聘人才库 "
        Dim dt As Foxtable.DataTable = sqlc.ExecuteReader(False)
        e.Sender.ComboList = dt.GetComboListString("录入", "", "")
    End Sub

    Public Sub Aflf6Z9jUr6u1I4Ez(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("按指定年月获取销售考勤数据")
    End Sub

    Public Sub AxQb2Ak7JRa1T5URo(ByVal e As Foxtable.ControlEventArgs)
        ' The sender's drop-down list is whatever the named function returns when given 2019 as
        ' its argument.
        e.Sender.combolist = Functions.Execute("获取下拉有效年", 2019)
    End Sub

    ''' <summary>
    ''' Copies fields from the current row of the bank-card table into controls with the same names.
    ''' This needs a current row to exist in that table.
    ''' </summary>
    Public Sub AY5IsRC7tPl2nmaBY(ByVal e As Foxtable.FormEventArgs)
        '拖数据源
        e.Form.Controls("中国建设银行").text = "中国建设银行"
        e.Form.Controls("工行_办理类型").text = Tables("销售模块_银行卡管理_table1").Current("工行_办理类型")
        e.Form.Controls("消费卡_办理类型").text = Tables("销售模块_银行卡管理_table1").Current("消费卡_办理类型")
        e.Form.Controls("工行_卡号").text = Tables("销售模块_银行卡管理_table1").Current("工行_卡号")
        e.Form.Controls("工行_开户行").text = Tables("销售模块_银行卡管理_table1").Current("工行_开户行")
        e.Form.Controls("工行卡号").text = Tables("销售模块_银行卡管理_table1").Current("工行卡号")
        e.Form.Controls("建行_办理类型").text = Tables("销售模块_银行卡管理_table1").Current("建行_办理类型")
        e.Form.Controls("建行_卡号").text = Tables("销售模块_银行卡管理_table1").Current("建行_卡号")
        e.Form.Controls("建行_开户行").text = Tables("销售模块_银行卡管理_table1").Current("建行_开户行")
        e.Form.Controls("建行卡号").text = Tables("销售模块_银行卡管理_table1").Current("建行卡号")
        e.Form.Controls("省份").text = Tables("销售模块_银行卡管理_table1").Current("省份")
        e.Form.Controls("员工编号").text = Tables("销售模块_银行卡管理_table1").Current("员工编号")
        e.Form.Controls("员工姓名").text = Tables("销售模块_银行卡管理_table1").Current("员工姓名")
        e.Form.Controls("中国工商银行").text = Tables("销售模块_银行卡管理_table1").Current("中国工商银行")
        e.Form.Controls("日期").text = Tables("销售模块_银行卡管理_table1").Current("日期")
        e.Form.Controls("消费卡_卡号").text = Tables("销售模块_银行卡管理_table1").Current("消费卡_卡号")
        e.Form.Controls("消费卡_银行").text = Tables("销售模块_银行卡管理_table1").Current("消费卡_银行")
        e.Form.Controls("消费卡_开户行").text = Tables("销售模块_银行卡管理_table1").Current("消费卡_开户行")
        e.Form.Controls("消费卡卡号").text = Tables("销售模块_银行卡管理_table1").Current("消费卡卡号")
        e.Form.Controls("变更记录").text = Tables("销售模块_银行卡管理_table1").Current("变更记录")
        e.Form.Controls("消费卡_卡号").text = Tables("销售模块_银行卡管理_table1").Current("消费卡_卡号")
        e.Form.Controls("消费卡_开户行").text = Tables("销售模块_银行卡管理_table1").Current("消费卡_开户行")
        e.Form.Controls("消费卡_银行").text = Tables("销售模块_银行卡管理_table1").Current("消费卡_银行")
        e.Form.Controls("消费卡卡号").text = Tables("销售模块_银行卡管理_table1").Current("消费卡卡号")
        e.Form.Controls("提示").text = "消费卡:(1)业务员费用的报销需依据收款方出具的发票与银联卡或者信用卡对应的刷卡清单,两单一致才可以报销。(2)刷卡清单的卡号必须与备案的消费卡号一致,且同一时间每个业务员只能报备一张消费卡。"

        '锁定
        Dim tmpfields() As String = {"工行_办理类型", "工行_卡号", "工行_开户行", "工行卡号", "建行_办理类型", "建行_卡号", "建行_开户行", "建行卡号", "省份", "员工编号", "员工姓名", "中国工商银行", "中国建设银行", "消费卡_卡号", "消费卡_银行", "消费卡卡号", "消费卡_开户行", "消费卡_办理类型"}
        ' Disables each listed control so that the copied values are shown read-only. The 日期, 变更记录
        ' and 提示 controls stay enabled.
        For Each field As String In tmpfields
            e.Form.Controls(field).enabled = False
        Next
    End Sub

    Public Sub Ak8z08tUvfqwMv80g(ByVal e As Foxtable.ControlEventArgs)
        ' The condition 1=1 matches every row, so this shows all rows again.
        Tables("劳资模块_市场划分_table1").Filter = " 1=1 "
    End Sub

    ''' <summary>
    ''' The load filter must be set before Load, so that only rows with beDefault = 1 are fetched
    ''' from the data source.
    ''' </summary>
    Public Sub AinunZM8f8YYuCvaa(ByVal e As Foxtable.FormEventArgs)
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDefault = 1"
        Tables(e.Form.Name & "_Table1").DataTable.Load
    End Sub

    Public Sub Aa9QxifQYn8uoLAyZ(ByVal e As Foxtable.ControlEventArgs)
        Dim keyword As String = Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''")
        ' The keyword has its quotes doubled. A row passes when its employee name, employee number
        ' or company mail column contains the keyword.
        Tables("内勤模块_代表计划管理_table2").Filter = "  员工姓名  Like '%" + keyword + "%' or 员工编号  like '%" + keyword + "%'or 公司邮箱  like '%" + keyword + "%'  "
    End Sub

    Public Sub ApsYcV76HqhCzmMuU(ByVal e As Foxtable.ControlEventArgs)
        Tables("内勤模块_代表计划管理_table2").Filter = ""
    End Sub

    Public Sub AchJALNh6SCI3MqCJ(ByVal e As Foxtable.ControlEventArgs)
        ' Rejects a quantity of zero or less. Otherwise the quantity is checked against the
        ' maximum for the chosen unit: the second unit when the box is checked, else the main
        ' unit. For example, 12 against a second-unit maximum of 10 is refused.
        If e.Form.Controls("数量").value <= 0 Then
            MsgBox("请填写要出库的数量")
            Exit Sub
        Else
            If e.Form.Controls("选择第二单位").checked Then
                If e.Form.Controls("数量").value > e.Form.Controls("第二单位最大值").value Then
                    MsgBox("出库数量超过库存数量,无法出库")
                    Exit Sub
                End If
            Else
                If e.Form.Controls("数量").value > e.Form.Controls("主单位最大值").value Then
                    MsgBox("出库数量超过库存数量,无法出库")
                    Exit Sub
                End If
            End If
            '将窗口中的值保存到物料管理子表中
            Dim row As Foxtable.DataRow = DataTables("物料管理子表").AddNew(1)
            ' These eleven names are both child-table column names and control names, so each
            ' column is filled from the control with the same name.
            Dim fields() As String = {"物料编号", "名称", "规格型号", "CAS", "批号", "是否批次相关", "单位类别", "单位", "数量", "生产厂家", "存放位置"}
            For Each field As String In fields
                row(field) = e.Form.Controls(field).value
            Next
            ' Marks the current source row as used with "是", then returns the form to its first
            ' tab.
            Tables(e.Form.Name & "_Table1").Current("是否已调用") = "是"
            e.Form.Controls("tabControl1").SelectedIndex = 0
        End If
    End Sub

End Module
