Imports System.IO
Imports C1.C1Preview
Imports Foxtable
Imports Xunit

Public Class Part084Tests
    ''' <summary>
    ''' The header grid over rdrecord01 in the 用友数据源 connection. Preview double-clicks the code cell
    ''' of its first row, so every test here previews the one receipt R'1.
    ''' </summary>
    Private ReadOnly receipts As Table

    Public Sub New()
        Dim dir As String = Start("084_part")
        ' Both the U8 helper and the form's 数据源 text box name this connection, and the previewed
        ' title table is expected to print the same name.
        Connections.Add("用友数据源", Path.Combine(dir, "u8.db"))
        ' The quote in R'1 must survive into the printed receipt number. cDefine10, cDefine11 and
        ' cHandler come back in the sign-off row as 保管人 李保, 验收人 赵验 and 审核人 王审.
        U8("create table rdrecord01 (ID integer, cCode text, dDate datetime, cVenName text, cWhName text, cHandler text, cDefine10 text, cDefine11 text)",
           "create table rdrecords01 (ID integer, cbsysbarcode text, cInvName text, cInvStd text, cBatch text, cComUnitName text, iNQuantity real, iQuantity real, cPBVCode text)",
           "insert into rdrecord01 values (1, 'R''1', '2024-03-15 00:00:00', '甲供应商', '一号库', '王审', '李保', '赵验')")
        Dim form As WinForm.Form = Forms.Add("行政模块_采购_用友入库单")
        form.Controls.Add(Of WinForm.TextBox)("数据源").Text = "用友数据源"
        ' The placeholders *验收人保管人* and *条件* stay in the template for the double-click to fill.
        ' Ordering by rowid keeps the lines in insertion order, which the row-by-row assertions
        ' rely on.
        form.Controls.Add(Of WinForm.TextBox)("sql").Text = "Select rdrecords01.*, *验收人保管人*, rdrecord01.cHandler From rdrecord01 Join rdrecords01 On rdrecords01.ID = rdrecord01.ID Where *条件* Order By rdrecords01.rowid"
        ' Opened here so the first test can check that the preview closes it again.
        Forms.Add("进度条").Open()
        receipts = Host.AddTable("行政模块_采购_用友入库单_Table1", "用友数据源", "Select * From rdrecord01", "084_part")
        receipts.DataTable.Load()
        ' Cleared last so that Preview's Single() calls see only the document from its own
        ' double-click.
        PrintDoc.Output.Clear()
    End Sub

    ''' <summary>
    ''' Runs each statement in turn on 用友数据源 rather than on the connection that Exec uses.
    ''' </summary>
    Private Sub U8(ByVal ParamArray statements() As String)
        For Each s As String In statements
            Call New SQLCommand With {.ConnectionName = "用友数据源", .CommandText = s}.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>Gives receipt R'1 its lines (barcode, name, spec, batch, unit, due, received, invoice code),
    ''' double-clicks it and returns the previewed document's tables: title, header, lines, sign-off.</summary>
    Private Function Preview(ByVal ParamArray lines() As String) As RenderTable()
        ' Every line gets ID 1, so all of them join to receipt R'1.
        For Each l As String In lines
            U8("insert into rdrecords01 values (1, " & l & ")")
        Next
        Host.Raise(receipts, "DoubleClick", Cell(receipts, 0, "cCode"))
        Assert.Equal("Preview", PrintDoc.Output.Single().Key)
        ' Body children are expected in the order title, header, lines, sign-off.
        Return PrintDoc.Output.Single().Value.Body.Children.Cast(Of RenderTable)().ToArray()
    End Function

    Private Shared Function RowOf(ByVal t As RenderTable, ByVal row As Integer) As String()
        ' Merged cells are still read one column at a time, so the total row yields seven entries
        ' although its first cell spans five columns.
        Return Enumerable.Range(0, t.Cols.Count).Select(Function(c) t.Cells(row, c).Text).ToArray()
    End Function

    <Fact>
    Public Sub DoubleClickPreviewsTheReceiptWithItsLinesTotalAndSignOff()
        ' Codes INV-B, INV-A, INV-B become the list 1. INV-A, 2. INV-B, so the lines print 发票2,
        ' 发票1, 发票2. Barcode X|Y|001 keeps only 001, and batch B1 adds a 批号 line under the spec.
        Dim t() As RenderTable = Preview("'X|Y|001', '阿莫西林', '0.25g', 'B1', '盒', 10, 9.5, 'INV-B'",
                                         "'002', '维C', '100片', '', '瓶', 5, 5, 'INV-A'",
                                         "'Z|003', '碘伏', '500ml', '', '瓶', 2, 2.25, 'INV-B'")
        Assert.Equal("用友数据源", CType(t(0).Cells(0, 0).Area.Children.Single(), RenderText).Text)
        Assert.Equal({"", "入   库   单", ""}, RowOf(t(0), 0))
        Assert.Equal({"", "2024年03月15日", "     入库单号: R'1"}, RowOf(t(0), 2))
        Assert.Equal({"供应商名称", "甲供应商", "发票号码", "1. INV-A" & vbCrLf & "2. INV-B", "验收仓库", "一号库", "入库日期", "2024-03-15"}, RowOf(t(1), 0))
        ' Several codes are printed left-aligned; with one code the alignment stays unset.
        Assert.Equal(AlignHorzEnum.Left, t(1).Cells(0, 3).Style.TextAlignHorz)
        ' Two heading rows, at least ten line rows and one total: 2 + 10 + 1 = 13 even with three
        ' lines.
        Assert.Equal(13, t(2).Rows.Count)
        Assert.Equal({"001", "阿莫西林", "0.25g" & vbCrLf & "批号:B1", "盒", "10.000000", "9.500000", "发票2"}, RowOf(t(2), 2))
        Assert.Equal({"002", "维C", "100片", "瓶", "5.000000", "5.000000", "发票1"}, RowOf(t(2), 3))
        Assert.Equal({"003", "发票2"}, {t(2).Cells(4, 0).Text, t(2).Cells(4, 6).Text})
        ' The total column holds received quantities: 9.5 + 5 + 2.25 = 16.75, printed as 17.
        Assert.Equal({"合计", "", "", "", "", "17", "-"}, RowOf(t(2), 12))
        Assert.Equal(5, t(2).Cells(12, 0).SpanCols)
        Assert.Equal({"保管人", "李保", "验收人", "赵验", "审核人", "王审"}, RowOf(t(3), 0))
        Assert.False(Forms("进度条").Opened)
    End Sub

    <Fact>
    Public Sub OneInvoiceCodeIsPrintedAsItIsAndItsLinesSaySameAsAbove()
        Dim t() As RenderTable = Preview("'001', '阿莫西林', '0.25g', '', '盒', 10, 10, 'INV-A'",
                                         "'002', '维C', '100片', '', '瓶', 5, 5, ''",
                                         "'003', '碘伏', '500ml', '', '瓶', 2, 2, 'INV-A'")
        Assert.Equal("INV-A", t(1).Cells(0, 3).Text)
        Assert.Null(t(1).Cells(0, 3).Style.TextAlignHorz)
        ' With one distinct code, lines carrying it say 同上 and the line with an empty code stays
        ' blank.
        Assert.Equal({"同上", "", "同上"}, {t(2).Cells(2, 6).Text, t(2).Cells(3, 6).Text, t(2).Cells(4, 6).Text})
    End Sub

    <Fact>
    Public Sub MoreThanTenLinesGrowTheTableAndPutTheTotalAfterTheLast()
        Preview(Enumerable.Range(1, 12).Select(Function(i) "'" & i & "', 'n', 's', '', 'u', 1, 1.5, 'INV-A'").ToArray())
        Dim lines As RenderTable = CType(PrintDoc.Output.Single().Value.Body.Children(2), RenderTable)
        ' Twelve lines pass the ten-row minimum: 2 + 12 + 1 = 15 rows, with the last line at row
        ' 13 and the total 12 × 1.5 = 18 at row 14.
        Assert.Equal(15, lines.Rows.Count)
        Assert.Equal("12", lines.Cells(13, 0).Text)
        Assert.Equal({"合计", "18", "-"}, {lines.Cells(14, 0).Text, lines.Cells(14, 5).Text, lines.Cells(14, 6).Text})
    End Sub
End Class
