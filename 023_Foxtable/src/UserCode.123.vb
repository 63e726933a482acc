' Event handlers for Foxtable forms that filter, load, sort and format bound tables, toggle
' controls, and open other forms. Handlers hand values to the forms they open through the shared
' Vars dictionary, writing them before Show or Open runs. Table names are usually built as form
' name plus "_Table1" or "_Table2", so each handler only works on forms whose bound tables follow
' that naming. Filters are either in-memory (Filter) or server-side (LoadFilter followed by Load).
' One routine prints a permissions catalogue through the C1 preview engine.
Option Compare Text

Imports System.Drawing
Imports System.Windows.Forms
Imports Foxtable
Imports C1.C1Preview

Partial Public Module UserCode

#Region "树节点选择更换"
    ''' <summary>
    ''' Two fixed node names pick out rows with or without a department code. Any other node filters
    ''' by code prefix, so a node named "01" shows codes "01" and "0101".
    ''' </summary>
    Public Sub ABfgwQR5QhUrASSlC(ByVal e As Foxtable.TreeViewEventArgs)
        Dim treeview1 As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim filterst As String = ""
        If treeview1.SelectedNode.Name = "未分配部门人员" Then
            ' An empty string and null are treated alike as unassigned.
            filterst = "部门代码 ='' or 部门代码 is null"
            Tables("基础档案_权限管理_table1").Filter = filterst
        ElseIf treeview1.SelectedNode.Name = "已分配部门人员" Then
            filterst = "部门代码 <>'' and 部门代码 is not null"
            Tables("基础档案_权限管理_table1").Filter = filterst
        Else
            filterst = "部门代码 like '" & e.Node.Name & "%'"
            Tables("基础档案_权限管理_table1").Filter = filterst
        End If
    End Sub
#End Region
#Region "点击图片放大"
    Public Sub ArGbcvRxg2RHVWRgT(ByVal e As Foxtable.ControlEventArgs)
        Vars("通用模块_传递数据来源字段") = "url"
        ' The sender's image path and a source marker are stored before Show, so they are already
        ' set when the viewer form opens.
        Vars("窗口传递参数文本") = e.Sender.ImageFile
        Forms("通用窗口_图片查看").Show()
    End Sub
#End Region
#Region "区分权限进入"
    Public Sub Asetb8U3JLy8r4mkF(ByVal e As Foxtable.ControlEventArgs)
        ' The form opens only if the permission function returns true for this permission key;
        ' otherwise the user gets a message.
        If Functions.Execute("ZMQX", {"招聘培训_简历库_招聘岗位管理"}) Then
            Forms("招聘培训_简历库_岗位管理").Open()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub
#End Region
#Region "多关键字用or查询"
    Public Sub AD4iXbUq0VQWA6NvE(ByVal e As Foxtable.ControlEventArgs)
        Dim text As String = e.Sender.text
        Dim myarr() As String = {"cCusCode", "cCusName"}
        Dim filterst As String
        For Each myst As String In myarr
            ' filterst starts as Nothing, which VB concatenates as an empty string. Single quotes
            ' in the input are doubled so they stay inside the literal.
            filterst &= " or " & myst & " like '%" & Replace(text, "'", "''") & "%'"
        Next
        ' Strips the leading " or ". For example, " or cCusCode like '%a%' or cCusName like '%a%'"
        ' becomes "cCusCode like '%a%' or cCusName like '%a%'". The trailing quote stops trailing
        ' characters from being trimmed.
        filterst = filterst.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table2").Filter = filterst
    End Sub
#End Region
#Region "打开默认正常数据"
    Public Sub AOvXdUZJScyM2m6eK(ByVal e As Foxtable.ControlEventArgs)
        ' LoadFilter must be set before Load, because Load fetches only the rows matching it.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 存储状态 = '正常'  "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub
#End Region
#Region "取消该行数据"
    Public Sub Aucg52gSWynNpbb8j(ByVal e As Foxtable.ControlEventArgs)
        ' Discards unsaved edits on the current row before the form closes.
        Tables("基础档案_终端医院").Current.Reject()
        e.Form.Close()
    End Sub
#End Region
#Region "市场交接选择不同"
    Public Sub AsSnsA23fm58BmRPA(ByVal e As Foxtable.ControlEventArgs)
        ' "否" locks every handover field. Any other value unlocks them and copies the original
        ' province into the new province as a starting value.
        If e.Form.Controls("原市场是否交接").text = "否" Then
            e.Form.Controls("交接人").enabled = False
            e.Form.Controls("交接人电话").enabled = False
            e.Form.Controls("交接人工号").enabled = False
            e.Form.Controls("新市场").enabled = False
            e.Form.Controls("新市场科室").enabled = False
            e.Form.Controls("现省份").enabled = False
            e.Form.Controls("Button3").enabled = False
        Else
            e.Form.Controls("交接人").enabled = True
            e.Form.Controls("交接人电话").enabled = True
            e.Form.Controls("交接人工号").enabled = True
            e.Form.Controls("新市场").enabled = True
            e.Form.Controls("新市场科室").enabled = True
            e.Form.Controls("现省份").enabled = True
            e.Form.Controls("Button3").enabled = True
            e.Form.Controls("现省份").text = e.Form.Controls("原省份").text
        End If
    End Sub
#End Region
#Region "保存并退出添加任务"
    Public Sub AVazNU0HV7SCWqrps(ByVal e As Foxtable.ControlEventArgs)
        Tables("个人模块_年终总结表编辑_table1").Current("任务名称") = e.Form.Controls("TextBox1").value
        Tables("个人模块_年终总结表编辑_table1").Current("年度工作总量") = e.Form.Controls("TextBox2").value
        Tables("个人模块_年终总结表编辑_table1").Current("工作完成质量") = e.Form.Controls("TextBox3").value
        ' Save runs after all three fields are written, so they are persisted together before the
        ' form closes.
        Tables("个人模块_年终总结表编辑_table1").Save()
        e.Form.Close()
    End Sub
#End Region
    Public Sub A073kcSWzX1zrDeJH(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name & "_Table1")
            ' Only rows with workflowid 151 are fetched, newest requestid first.
            .DataTable.LoadFilter = "[workflowid] = '151' "
            .DataTable.Load()
            .Sort = "requestid desc"
        End With
    End Sub
#Region "假期管理独生子女陪护假默认显示全部"
    Public Sub AYIA6g4yY3WH44rHx(ByVal e As Foxtable.ControlEventArgs)
        ' The text variable is set before the generic open routine runs, so the opened form sees
        ' "全部".
        Vars("窗口传递参数文本") = "全部"
        Functions.Execute("打开窗口通用方法", {"假期管理_独生子女陪护假管理", 2})
    End Sub
#End Region
#Region "默认销售在职的人员"
    Public Sub AGYHzmjzQNjwdZhXc(ByVal e As Foxtable.FormEventArgs)
        ' The a. and b. prefixes are aliases in the load query, so this filter only fits a data
        ' source that joins those two sets.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.staffType='销售' and b.雇佣状态='在职' "
        Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = "a.staffId desc"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        ' Headers are localized after Load, once the columns exist.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub
#End Region
#Region "手动点击带出时间到离店时间"
    Public Sub AnZrLaGaTby0L9ZEb(ByVal e As Foxtable.ControlEventArgs)
        ' Reuses button3's click handler instead of duplicating its logic.
        e.Form.Controls("button3").performClick()
    End Sub
#End Region
#Region "批量获取医易网会员信息-常规判断32行列未添加-更改于2018年7月"


    Public Sub AOhVhWQ0lU5SjB6OD(ByVal e As Foxtable.FormEventArgs)

        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        Dim myoldarr(), mynewarr() As String
        mynewarr = {"员工编号", "员工姓名", "雇佣状态", "省份", "doctor_code", "realname", "hospital", "department" _
        , "position", "createTime", "certification_time", "status", "updateTime"}
        ' Positions match mynewarr one for one (13 entries each), so index i sets the caption of
        ' column mynewarr(i).
        myoldarr = {"belrilin_员工编号", "belrilin_员工姓名", "belrilin_雇佣状态", "belrilin_省份" _
        , "医易网_会员id", "医易网_姓名", "医易网_医院", "医易网_科室", "医易网_职称", "创建时间", "医易网_认证时间", "状态", "更新时间"}
        For i As Integer = 0 To mynewarr.Length - 1
            tb.Cols(mynewarr(i)).Caption = myoldarr(i)
        Next
        tb.DataTable.BuildHeader()
        tb.Sort = "createTime desc"
        ' The argument alternates column name and width in pixels.
        tb.SetColVisibleWidth("员工编号|70|员工姓名|70|雇佣状态|70|省份|70|doctor_code|70|realname|70|hospital|285|department|70|position|70|certification_time|70|createTime|70|status|70|updateTime|70")
        tb.DataTable.AddUserStyle("离职", Color.Red, Color.Black)

    End Sub
#End Region
#Region "单击光标查看商业公司历史出存"
    Public Sub AvpUSPy9CxvSJDi7w(ByVal e As Foxtable.ControlEventArgs)
        ' The table is loaded only if it is not already in memory, so existing rows are not
        ' fetched again.
        If DataTables.Contains("商务模块_商业公司进出存") = False Then
            DataTables.Load("商务模块_商业公司进出存")
        End If
        Forms("商务模块_流向管理_商业公司历史进出存").Show()
    End Sub
#End Region
#Region "手动刷新数据源 230616"
    Public Sub Al3yIg5FDQrUSrVQq(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button13").performClick()
    End Sub
#End Region
#Region "13 填充数据源 230714"
    Public Sub ApBTg9Np9qnnXwZH5(ByVal e As Foxtable.ControlEventArgs)
        Dim st, et As Date
        Dim myfilterst As String
        st = e.Form.Controls("st").Value
        et = e.Form.Controls("et").Value
        myfilterst = "a.beDel=0 "
        ' An empty date control yields Date's default value, so that bound is left out of the
        ' filter.
        If st <> Nothing Then
            myfilterst = myfilterst & "and a.shipmentDate >='" & st & "' "
        End If
        If et <> Nothing Then
            ' Uses less than the next day so the whole end day is included. For example, et 2
            ' March gives shipmentDate < 3 March.
            myfilterst = myfilterst & "and a.shipmentDate <'" & et.AddDays(1) & "' "
        End If

        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = myfilterst
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        ' Sorting by no first groups equal values together, which the column merge below needs in
        ' order to merge them.
        Tables(e.Form.Name & "_Table1").Sort = "no desc"
        With Tables(e.Form.Name & "_Table1")
            .MergeMode = Foxtable.MergeModeEnum.MergeByCols
            ' Clearing first keeps repeated runs from adding the same merge columns again.
            .MergeCols.Clear()
            .MergeCols.Add("no")
            .MergeCols.Add("cSOCode")
            .MergeCols.Add("customerName")
            .MergeCols.Add("shipmentNo")
            .MergeCols.Add("trackingNo")
            .AllowMerge = True
        End With
    End Sub
#End Region
#Region "自定义表头 230714"
    Public Sub AUnJQO3R2SWApPYy2(ByVal e As Foxtable.ControlEventArgs)
        Dim currentwidth As String = Tables(e.Form.Name & "_Table2").GetColVisibleWidth()
        Dim tname2, windowname, checktablename As String
        tname2 = "lyg_inventory_storage"
        windowname = e.Form.Name
        checktablename = "Table2"
        ' Packs four values into one text variable joined by "+": current widths, storage table
        ' name, form name and table key.
        Vars("窗口传递参数文本") = currentwidth & "+" & tname2 & "+" & windowname & "+" & checktablename
        ' The numeric variable is reset to 0 together with the text.
        Vars("窗口传递参数数字") = 0
        Forms("通用窗口_自定义表头_新").Show
    End Sub
#End Region
#Region "11 加载网页 230714"
    Public Sub APKzO0EVTYEZGzeks(ByVal e As Foxtable.FormEventArgs)
        With CType(e.Form.Controls("WebBrowser1"), Foxtable.WinForm.WebBrowser)
            .OfficeToolBar = True
            .Address = "C:\我武项目云\书生剑\Attachments\zhexiantu.htm"
        End With
    End Sub
#End Region
#Region " 第0天是入职当天12 230829"
    Public Sub ADmCtuPAI13cFWLR2(ByVal e As Foxtable.ControlEventArgs)
        ' Year and month are passed as one string joined by "|".
        Vars("窗口传递参数文本") = e.Form.Controls("belongedYear").value & "|" & e.Form.Controls("belongedMonth").value
        Forms("商务模块_流向数据新_导入流向明细").Show
    End Sub
#End Region
#Region "手动关闭窗口 230908"
    Public Sub AtGugrNswXmqPrQ0L(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub
#End Region
#Region "申时零 230922"
    Public Sub A42nwSHT4wCC65iv2(ByVal e As Foxtable.FormEventArgs)
        Dim myvarvalue As Integer = Vars("窗口传递参数数字")
        ' A value of 0 means nothing was passed, so the table is left unloaded.
        If myvarvalue = 0 Then Return
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.resourceId=" & myvarvalue
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Sort = "操作时间 desc"
    End Sub
#End Region
#Region "qixie  20231020"
    Public Sub A5EDF2FsRy44kaM4p(ByVal e As Foxtable.ControlEventArgs)
        MsgBox("已上线,关闭功能")
    End Sub
#End Region
#Region "调岗申请按员工查询"
    Public Sub ApiemLZRPcSzlvbdv(ByVal e As Foxtable.ControlEventArgs)
        ' Matches the text anywhere in either the employee number or the name.
        Tables("销售模块_调岗申请_Table1").Filter = "  员工编号  Like '%" & Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''") & "%'  or 员工姓名  Like '%" & Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''") & "%'    "

    End Sub
#End Region
#Region "竞业交付"
    Public Sub AmEgn2nRa54JQThoE(ByVal e As Foxtable.ControlEventArgs)

    End Sub
#End Region
#Region "静态数据"
    Public Sub AfpeNlmbnzHkfL7K3(ByVal e As Foxtable.ControlEventArgs)
        Forms("系统_运维管理_静态数据字典配置").Show()
    End Sub
#End Region
#Region "getup2023"
#Region "初始化页数(数据)-分组"
    ''' <summary>
    ''' Builds a preview table with a header in row 0 and catalogue rows starting at row 1. Column
    ''' widths and right alignment for numeric or date columns are taken from the source table.
    ''' </summary>
    Public Sub Afvf1CQKAiHVFekKu(ByVal e As Foxtable.ControlEventArgs) '划分分组
        Dim doc As New PrintDoc()
        Dim rt As New RenderTable
        Dim tb As Table = Tables("基础档案_权限目录")
        Dim myarr() As String = {"分组", "模块", "权限"}
        With rt
            .Width = "Auto"
            .SplitHorzBehavior = SplitBehaviorEnum.SplitIfNeeded
            .Style.Font = tb.Font '字体
        End With
        For i As Integer = 0 To myarr.Length - 1
            rt.Cells(0, i).Text = myarr(i)  '标题栏设置, 标题居中
            With rt.Cells(0, i)
                .Style.TextAlignHorz = AlignHorzEnum.Center
            End With
            With rt.Cols(i)
                .Width = tb.Cols(myarr(i)).PrintWidth
            End With  '设置列宽
            If tb.Cols(myarr(i)).IsNumeric OrElse tb.Cols(myarr(i)).IsDate Then  '设置列样式(是数字或者时间则右对齐)
                With rt.Cols(i)
                    .Style.TextAlignHorz = AlignHorzEnum.Right
                End With
            End If
            '添加数据
            For n As Integer = 0 To tb.Rows.Count - 1
                ' The n + 1 offset leaves row 0 for the header.
                rt.Cells(n + 1, i).Text = tb.Rows(n).Item(myarr(i))
            Next
        Next
        rt.Style.GridLines.All = New LineDef(Color.Gray)
        rt.CellStyle.Spacing.All = 0.5
        rt.Rows(0).Style.TextAlignHorz = AlignHorzEnum.Center
        ' Marks row 0 as a header group, so it repeats on every printed page.
        rt.RowGroups(0, 1).Header = TableHeaderEnum.All '设置冻结行
        doc.Body.Children.Add(rt)
        doc.Preview() '打印预览
    End Sub
#End Region
#End Region
#Region "上传pdf"
    Public Sub AniTf8aF0lBJh9hQx(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New OpenFileDialog()
        ' Each filter is a description|pattern pair. Only the selected path is written to the
        ' form; the file itself is not read.
        dlg.Filter = "pdf文件|*.pdf|图形文件|*.bmp;*.jpg;*.gif|word文件|*.doc;*.docx|ppt文件|*.ppt;*.pptx|excel文件|*.xls;*.xlsx"
        If dlg.ShowDialog() = DialogResult.OK Then

            e.Form.Controls("fileLocation").text = dlg.FileName
        End If
    End Sub
#End Region
#Region "9999 点击查看未导入 230509"
    Public Sub AWxb8BLTcRxlATK6j(ByVal e As Foxtable.ControlEventArgs)
        Forms("固定资产管理_未导入清单").Show
    End Sub
#End Region


End Module
