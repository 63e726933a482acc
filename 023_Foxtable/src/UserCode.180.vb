' Event handlers for Foxtable forms, each finding its grid by the form name plus "_Table1" (and
' "_Table2"). Several quick-search handlers turn the sender's text into an OR chain of LIKE
' conditions on chosen columns and set it as the grid filter. Other handlers load rows with a
' LoadFilter, export grids or templates to Excel and open them, build a Word report, or open
' another form after storing a value in Vars so it is in place when that form loads. Option
' Compare Text makes VB's = and Like comparisons case-insensitive, but not String.Contains.
Option Compare Text
Imports Foxtable
Imports Foxtable.Sheet
Imports Foxtable.Command
Imports System.Data.OleDb
Imports System
Imports System.IO
Imports Foxtable.WinForm
Imports System.Media
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Reflection
Imports Foxtable.Events
Imports C1.C1Excel
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports System.Net.Mail
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports System.Web

Partial Public Module UserCode

    Public Sub AFGmeDwKhXbbHQuqM(ByVal e As Foxtable.ControlEventArgs)
        Dim s As String
        Dim filterstrings As String
        ' One slot per column of the grid, so the search covers every column; the names fill the
        ' array in column order.
        Dim list(Tables(e.Form.Name & "_Table1").Cols.Count-1)As String
        For colIndex = 0 To Tables(e.Form.Name & "_Table1").Cols.Count-1
            list(colIndex) = Tables(e.Form.Name & "_Table1").Cols(colIndex).Name
        Next
        ' Single quotes are doubled so the typed text cannot close the string literal inside the
        ' filter expression.
        s = e.Sender.text.Replace("'", "''")
        For Each cc In list

            ' Each column adds " or col like '%text%'"; for columns A, B and text x this gives "
            ' or A like '%x%' or B like '%x%'".
            filterstrings += " or " & cc & " like '%" & s & "%'"
        Next
        ' Trim removes the outer spaces, then the leading "o" and "r" of the first " or ", e.g. "
        ' or A like '%x%'" becomes " A like '%x%'"; the trailing quote stops any trimming at the
        ' end.
        filterstrings = filterstrings.Trim.Trim("o"c).Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filterstrings
    End Sub
    Public Sub AxywDdHf08RMwRNYR(ByVal e As Foxtable.ControlEventArgs)
        '用编号来定位库存卡片
        Vars.Var("窗口传递参数数字") = e.Form.Controls("id").value
        ' The id is stored before Show so the opened form can read it when it loads.
        Forms("销售模块_库存卡片_添加关联市场").Show()
    End Sub
    Public Sub AHF4gXZ1voYYAOAKM(ByVal e As Foxtable.ControlEventArgs)
        '将Datatable中特定数据导出到excel
        Dim _table As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        ' The whole export is refused if any row's paying bank lacks "交行"; nothing is written in
        ' that case.
        For Each row In Tables(e.Form.Name  & "_Table1").rows
            If Not row("付款帐号开户行").contains("交行") Then
                MessageBox.Show("存在非交行的付款,请核对")
                Exit Sub
            End If
        Next

        ' Ten source columns: the first eight are copied straight across, and the last two (收款银行,
        ' 收款地区) only feed the derived "是否交行账号" and "是否同城" columns.
        Dim sources(9) As String
        '这个是datatable中的列名
        sources(0) = "金额"
        sources(1) = "付款人帐号"
        sources(2) = "companyFullName"
        sources(3) = "付款帐号开户行"
        sources(4) = "收款帐号开户行"
        sources(5) = "收款人帐号"
        sources(6) = "收款人名称"
        sources(7) = "付款用途"
        sources(8) = "收款银行"
        sources(9) = "收款地区"
        ' Sixteen headers; columns 10 to 15 get a header and width but no cell values, so they
        ' stay empty in every row.
        Dim cols(15) As String
        '这个是要显示的表头title 列名
        cols(0) = "金额"
        cols(1) = "付款人账号"
        cols(2) = "付款方户名"
        cols(3) = "付款方账户开户行"
        cols(4) = "收款人开户行全称"
        cols(5) = "收款方账号"
        cols(6) = "收款方户名"
        cols(7) = "用途"
        cols(8) = "是否交行账号"
        cols(9) = "是否同城"
        cols(10) = "收款方支付行号"
        cols(11) = "币种"
        cols(12) = "ERP序号"
        cols(13) = "是否预约"
        cols(14) = "预约时间"
        cols(15) = "附言"
        '定义title的宽度
        Dim colswidth(15) As Integer
        colswidth(0) = 80
        colswidth(1) = 300
        colswidth(2) = 300
        colswidth(3) = 300
        colswidth(4) = 300
        colswidth(5) = 300
        colswidth(6) = 200
        colswidth(7) = 120
        colswidth(8) = 120
        colswidth(9) = 120
        colswidth(10) = 80
        colswidth(11) = 80
        colswidth(12) = 80
        colswidth(13) = 80
        colswidth(14) = 80
        colswidth(15) = 80
        Dim Book As New Foxtable.XLS.Book
        '开始做新文件,并添加title
        Dim sheet As Foxtable.XLS.Sheet = Book.Sheets(0)
        ' cols and colswidth both have 16 entries, so index i pairs a header with its width.
        For i As Integer = 0 To cols.Length - 1
            sheet(0, i).Value = cols(i)
            sheet.Cols(i).Width = colswidth(i)
        Next

        For rowindex As Integer = 0 To _table.Rows.Count - 1
            ' sources.Length - 3 is 7, so sources 0 to 7 go to sheet columns 0 to 7, one row below
            ' the header.
            For cellIndex As Integer = 0 To sources.Length - 3

                sheet(rowindex + 1, cellIndex).Value = _table.Rows(rowindex)(sources(cellIndex))
            Next

            ' Column 8 gets "0" when the receiving bank mentions 交通 or 交行, otherwise "1".
            Dim lastbank As String = _table.Rows(rowindex)(sources(sources.Length - 2))
            Dim sender As String
            Dim receiving As String
            If lastbank.Contains("交通") Or lastbank.Contains("交行") Then
                sheet(rowindex + 1, sources.Length - 2).Value = "0"
            Else
                sheet(rowindex + 1, sources.Length - 2).Value = "1"
            End If
            ' The payer's city comes from the paying bank branch: 漕河泾 maps to 上海, 德清 to 湖州,
            ' anything else to 未知.
            If _table.Rows(rowindex)("付款帐号开户行").contains("漕河泾") Then
                sender = "上海"
            ElseIf _table.Rows(rowindex)("付款帐号开户行").contains("德清") Then
                sender = "湖州"
            Else
                sender = "未知"
            End If
            ' The region is checked first, then the receiving bank's name; if neither matches,
            ' receiving keeps the raw region text.
            receiving = _table.Rows(rowindex)("收款地区")
            Dim zhanghu As String
            zhanghu = _table.Rows(rowindex)("收款帐号开户行")
            If receiving.Contains("上海") Then
                receiving = "上海"
            ElseIf receiving.Contains("德清") Or receiving.Contains("湖州") Then
                receiving = "湖州"
            ElseIf zhanghu.Contains("上海") Then
                receiving = "上海"
            ElseIf zhanghu.Contains("德清") Or zhanghu.Contains("湖州") Then
                receiving = "湖州"
            End If
            ' Column 9 is "0" only when both cities match, e.g. a 漕河泾 branch with region 上海市 gives
            ' 上海 = 上海 and "0"; a 未知 payer gives "1" unless the raw region text is literally 未知.
            If receiving = sender Then
                sheet(rowindex + 1, sources.Length - 1).Value = "0"
            Else
                sheet(rowindex + 1, sources.Length - 1).Value = "1"
            End If
        Next

        ' The file is saved and opened only when the dialog returns OK.
        Dim newfile As New SaveFileDialog
        newfile.Filter = "Excel文件|*.xls"
        If newfile.ShowDialog() = DialogResult.OK Then
            Book.Save(newfile.FileName)
            Dim P As New Foxtable.Process
            P.File = newfile.FileName
            P.Start()
        End If

    End Sub
    Public Sub Ak8Pb97kVnqytvaKE(ByVal e As Foxtable.ControlEventArgs)
        '下载模板
        Dim file As String
        Dim savefile As New SaveFileDialog
        savefile.Filter = "Excel文件|*.xls"
        savefile.FileName = "点刺销量上传模板"
        If savefile.ShowDialog() = DialogResult.OK Then
            file = ProjectPath & "Attachments\点刺销量上传模板.xls"
            ' The bundled template under Attachments is copied to the chosen path, overwriting any
            ' existing file, then opened.
            FileSys.CopyFile(file, savefile.FileName, True)
            Dim P As New Foxtable.Process
            P.File = savefile.FileName
            P.Start()
        End If
    End Sub
    Public Sub AHXLTM25rjmRNWLF2(ByVal e As Foxtable.ControlEventArgs)
        '非销入职通知
        If Functions.Execute("ZMQX","劳资_日常工作_人员档案_非销入职通知模板编辑") then

        Else
            ' The Then branch is empty, so only a failed check from ZMQX shows this message and
            ' stops before the template form opens.
            messagebox.show("你没有权限")
            exit sub
        end if

        ' The template name is set before the form opens so that form can pick it up.
        Vars.Var("窗口传递参数文本") = "非销入职邮件模板"
        forms("通用邮件模板新").show
    End Sub
    ''' <summary>
    ''' Both functions receive the text of the sender's current item, first to handle the
    ''' double-click and then to log module use.
    ''' </summary>
    Public Sub AkLUWKwZ4ZEZ1spMQ(ByVal e As Foxtable.ControlEventArgs)
        '记录使用记录代码1
        Functions.Execute("主窗口双击", {e.Sender.current.text})

        '记录使用记录代码2
        Functions.Execute("记录模块使用记录", {e.Sender.current.text})
    End Sub
    Public Sub AlL7EodlgH8DHRJuO(ByVal e As Foxtable.ControlEventArgs)
    End Sub
    Public Sub AkivUluSnBonYmgwQ(ByVal e As Foxtable.FormEventArgs)
        '已匹配标准字段
        Dim Table1Col as string() = {"province", "thirdSalor", "endName","source","hospitalCode","remark","createTime"}
        Dim table1ColText as string() = {"省份", "三级分销", "终端名称","数据来源","医院编码","备注","匹配创建时间"}

        ' Table1Col and table1ColText are parallel arrays; index i pairs a field with its caption,
        ' so both must keep the same length and order.
        For i = 0 To Table1Col.Length -1
            Tables(e.Form.Name & "_Table1").Cols(Table1Col(i)).Caption = Table1ColText(i)
        Next
        ' Headers are rebuilt after the captions change so the grid shows the new names.
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
        ' The argument alternates column name and width, separated by "|".
        Tables(e.Form.Name & "_Table1").SetColVisibleWidth("province|70|thirdSalor|274|endName|378|source|70|hospitalCode|70|remark|346|createTime|170")
        Tables(e.Form.Name & "_Table1").Sort = "createTime desc"

        With Tables(e.form.name & "_Table2")
            .Cols("modifyTime").Caption = "修改时间"
            .Cols("content").Caption = "修改内容"
            .DataTable.BuildHeader()
        End With

    End Sub
    Public Sub AS5niGWootteUeCD2(ByVal e As Foxtable.ControlEventArgs)
        '快速搜索
        Dim s As String
        Dim filterstrings As String
        ' Same OR-of-LIKE search as above, limited to these four fields.
        Dim fileds As String() = {"storageName","hName","staffName","staffId"}
        s = e.Sender.text.Replace("'", "''")
        For Each cc In fileds

            filterstrings += " or " & cc & " like '%" & s & "%'"
        Next
        filterstrings = filterstrings.Trim.Trim("o"c).Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filterstrings
    End Sub
    Public Sub AroiiTONseVksZzl3(ByVal e As Foxtable.ControlEventArgs)
        '更新数据中文转map
        for each row in Tables(e.Form.Name & "_Table1").Rows()
            ' Each row gets the upper-cased result of GetpinYin on fullname and is saved at once,
            ' one save per row.
            row.Item("jpName") = GetpinYin(row.Item("fullname"),1).ToUpper()
            row.save()
        next
    End Sub
    Public Sub ArZRzcQDKBA4G7FWL(ByVal e As Foxtable.ControlEventArgs)
        '加载计算方案定义代码
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " _Identify is not null "
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)

    End Sub
    Public Sub ANjLXAJXdlaR51x63(ByVal e As Foxtable.ControlEventArgs)
        '添加类名
        Forms("行政模块_档案管理_增加类名").Open()
    End Sub
    Public Sub AvQpHGWNL3PpLPQZQ(ByVal e As Foxtable.ControlEventArgs)
        '权限设置-代码-加载场景
        If Functions.Execute("ZMQX","【个人_个人模块_快递地址管理_协调部权限】") then
            Tables(e.Form.Name & "_Table1").Filter = "职员身份 = '销售'"
            Tables(e.Form.Name & "_Table1").Sort = "提交日期 desc"

        Else
            Tables(e.Form.Name & "_Table1").Filter = ""
            Tables(e.Form.Name & "_Table1").Sort = "提交日期 desc"

        end if

    End Sub
    Public Sub AiGjtJ1NMu65e2O9W(ByVal e As Foxtable.ControlEventArgs)
        '设置工资条邮件自定义说明
        Forms("薪资模块_设置工资条邮件自定义说明").Show()

    End Sub
    Public Sub A0TPP26BMaCwA0MxX(ByVal e As Foxtable.ControlEventArgs)
        '快速过滤市场
        Dim s As String
        Dim filterstrings As String
        ' Same search pattern over province, city and storageName.
        Dim fileds As String() = {"province", "city","storageName"}
        s = e.Sender.text.Replace("'", "''")
        For Each cc In fileds

            filterstrings += " or " & cc & " like '%" & s & "%'"
        Next
        filterstrings = filterstrings.Trim.Trim("o"c).Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filterstrings
    End Sub
    Public Sub Ae7A3eKZd8PHBzfVI(ByVal e As Foxtable.ControlEventArgs)
        '取消
        Tables("销售模块_周计划表").Current.Reject
        e.Form.Close

    End Sub
    Public Sub AE4lTS5zJrytMFPrh(ByVal e As Foxtable.ControlEventArgs)
        '保存excel
        Dim savefile As New SaveFileDialog
        savefile.Filter = "Excel文件|*.xls"
        If savefile.ShowDialog() = DialogResult.OK Then

            ' The export includes row numbers and cell styles, and only what is visible in the
            ' grid.
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True

            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(savefile.FileName, "Sheet1", flags)

            Dim P As New Foxtable.Process
            P.File = savefile.FileName
            P.Start
        End If
    End Sub
    Public Sub APFe2BdORo7aHGlHc(ByVal e As Foxtable.ControlEventArgs)
        '按员工编号、日期设置Datatable过滤条件并加载Datatable
        If Not DataTables.Contains("内勤模块_新员工评估表") Then
            DataTables.Load("内勤模块_新员工评估表")
        End If

        ' Appending "" turns a missing Vars value into an empty string before the quotes are
        ' doubled; only the row for this employee and date is loaded.
        DataTables("内勤模块_新员工评估表").LoadFilter = "  员工编号 = '" & Replace(Vars.Var("通用模块_传递员工编号") & "", "'", "''") & "' and  日期 = '" & Replace(Vars.Var("通用模块_传递日期") & "", "'", "''") & "'  "

        DataTables("内勤模块_新员工评估表").Load(True)

        ' The employee number comes from the current row after the reload and becomes part of the
        ' report file name.
        Dim _empno As String = Tables("内勤模块_新员工评估表").Current.Item("员工编号")
        Dim _template As String


        _template = ProjectPath & "Attachments\模版_新员工胜任度评估表.docx"


        Dim _file As String

        _file = ProjectPath & "Reports\那啥生成的文件_" & _empno & ".doc"

        ' The Word report fills the .docx template from the table and writes it to the Reports
        ' folder, then builds and shows it.
        Dim _report As New Foxtable.WordReport(Tables("内勤模块_新员工评估表"), _template, _file)

        _report.Build()

        _report.Show()
    End Sub
    Public Sub AyLDdiqJtdAw3AYIF(ByVal e As Foxtable.FormEventArgs)
        '新增考评
        e.Form.Controls("年份").value = now.AddMonths(-1).Year
        ' Months 4 to 8 give 半年度考评; every other month gives 年度考评.
        if now.Month > 3 and now.Month < 9 then
            e.Form.Controls("类型").text = "半年度考评"
        else
            e.Form.Controls("类型").text = "年度考评"
        end if
        Functions.Execute("表头中文化函数",{e.Form.Name & "_Table1"})
    End Sub
    Public Sub AIV8zVjNgJ29SEqnp(ByVal e As Foxtable.ControlEventArgs)
        '加载文章信息
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "batch='" & Replace(e.Form.Controls("batch").Value & "", "'", "''")  & "'"
        Tables(e.Form.Name & "_Table1").DataTable.LoadOrder=" createTime desc "
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub
    Public Sub ATVeUiqXpVPRqWNTL(ByVal e As Foxtable.ControlEventArgs)
        '权限设置-代码-加载场景2
        With Tables(e.Form.Name & "_Table1")

            ' Deleted rows are left out at load time; finished ones are then hidden by the grid
            ' filter.
            .DataTable.LoadFilter = "a.beDel = 0"
            .DataTable.Load(True)
            .Filter = "beFinished <> '已完成'"
        End With
    End Sub
    Public Sub At74wRgHQN1ZJ7snh(ByVal e As Foxtable.ControlEventArgs)
        '导入医易通数据
        Dim openfile As New OpenFileDialog
        openfile.Filter = "Excel文件|*.xls|Excel2007|*.XLSX"
        openfile.Multiselect = True


        If openfile.ShowDialog = DialogResult.OK Then
            '删除表数据
            DataTables("医易网易积分").DeleteFor("  ")
            DataTables("医易网易积分").Load(True)
            ' Every selected file's Sheet1$ is merged into the table, with the format chosen from
            ' the extension, compared in lower case.
            For Each file As String In openfile.FileNames
                Dim m As New Merger
                m.SourcePath = file
                If file.ToLower().Contains(".xlsx") Then
                    m.Format = "Excel2007"
                Else
                    m.Format = "Excel"
                End If
                m.SourceTableName = "Sheet1$"
                m.DataTableName = "医易网易积分"
                m.Merge()
            Next
        End If
        ' Save runs even when the dialog is cancelled.
        DataTables("医易网易积分").Save
    End Sub
    Public Sub AuZOwhxJTn2vkmMKa(ByVal e As Foxtable.ControlEventArgs)
        '专利设置提醒代码1
        Dim t As Table = Tables(e.Form.Name & "_Table1")

        ' Without a selected row there is no id to pass, so the user is asked to pick one.
        If t.Current Is Nothing Then
            MsgBox("请先选择要提醒的专利")
            Exit Sub
        End If

        Vars.Var("窗口传递参数数字") = t.Current.Item("id")

        Forms("证券模块_专利数据_新增提醒").Show()
    End Sub
    Public Sub AWETM3ByndBVYr2DT(ByVal e As Foxtable.ControlEventArgs)
        '添加
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' The new row becomes a child of the selected row.
        Dim currentRow As Row = t.Current
        If currentRow Is Nothing Then
            MsgBox("请先选择一行")
            Exit Sub
        End If
        Dim name As String = e.Form.Controls("pathName").text

        ' The path is the parent's path plus "/" plus the new name, e.g. "/a" and "b" give "/a/b";
        ' parentId links back to the parent's id.
        Dim path As String = currentRow.Item("path") & "/" & name
        Dim pParentId As Integer = currentRow.Item("id")

        Dim newRow As Foxtable.DataRow = t.DataTable.AddNew(1)
        newRow.Item("name") = name
        newRow.Item("path") = path
        newRow.Item("parentId") = pParentId
        newRow.Item("type") = "path"
        newRow.Item("createTime") = Now
        ' The new row is saved at once instead of waiting for a table-level save.
        newRow.save()



    End Sub
    Public Sub AUFdXQFeVb3oLixy8(ByVal e As Foxtable.ControlEventArgs)
        '加载公司的树状结构--2021.02.03
        If e.Sender.SelectedPage.Text = "社保公积金当前情况" Then
            Dim companyTree As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
            ' Distinct company, staff identity and social-security type for employees with
            ' moneyBeClear = 0; the left join keeps staff who have no payment record, and isnull
            ' gives them 无数据.
            Dim strSqlSelect1 As String =  "select distinct isnull(a.劳动合同类型,'无') as 所属公司,isnull(a.职员身份,'无') as 职员身份,isnull(b.socialSecurityType,'无数据') as 社保类型 from 基础档案_员工 a left join lyg_hr_payment_basic b on a.员工编号 = b.staffId where a.moneyBeClear = 0 group by a.劳动合同类型,a.职员身份,b.socialSecurityType"
            Dim socialPtable As Foxtable.DataTable = Functions.Execute("DataTableSQLSelect", {"精武门最高数据源", strSqlSelect1, False})
            ' The tree has three levels in the order 所属公司, 职员身份, 社保类型.
            companyTree.BuildTree(socialPtable,"所属公司|职员身份|社保类型","","")
        end if
    End Sub
    Public Sub Ag03lNP5mdQVgh4Qp(ByVal e As Foxtable.ControlEventArgs)
        '快速过滤
        Dim s As String
        Dim filterstrings As String
        ' Same OR-of-LIKE search over the asset fields.
        Dim fileds As String() = {"sAssetName", "sFirstDutyName","sAssetNum","sDeviceNum","sStyle","sStyleRemarks","sProductNum"}
        s = e.Sender.text.Replace("'", "''")
        For Each cc In fileds

            filterstrings += " or " & cc & " like '%" & s & "%'"
        Next
        filterstrings = filterstrings.Trim.Trim("o"c).Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filterstrings
    End Sub
End Module
