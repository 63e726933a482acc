' Event handlers for several Foxtable forms that open other windows, build filters and load
' conditions for tables, and switch controls on or off. Each table is found by this form's name
' plus a suffix such as "_Table1". Values pass between windows through OO_00oOO.Vars: some
' handlers set keys before opening a window, and load handlers read keys back. One pair of form
' events uses the "编辑器校验" key as a one-shot flag. Option Compare Text makes the "=" and Like
' string comparisons in this module case-insensitive.
Option Compare Text
Imports Foxtable

Partial Module UserCode
    ''' <summary>
    ''' 打开调岗申请新增窗口
    ''' </summary>
    ''' <param name="e">用户操作、事件和数据</param>
    Public Sub AiEV2CrteM4wp8YyJ(ByVal e As Foxtable.ControlEventArgs)
        '自定义代码

        OO_00oOO.Forms("销售模块_调岗申请_新增").Open(Int32.MaxValue, Int32.MaxValue)

        '用户函数、控件对象、公共对象等的用法，请参考Foxtable帮助文档
        '教程：http://foxtable.com/help/topic0046.html
        '窗体控件：http://www.foxtable.com/help/topic0122.html
    End Sub
    ''' <summary>
    ''' 窗体加载时候执行
    ''' </summary>
    ''' <param name="e">用户操作、事件和数据</param>
    Public Sub A7R76g1V7BCkIe8yf(ByVal e As Foxtable.FormEventArgs)
        '自定义代码
        e.Form.Controls("窗口传递参数文本").text = OO_00oOO.Vars.Var("窗口传递参数文本")
        ' Clicked only after the passed parameter has been copied into its text box, so whatever
        ' the 刷新 handler reads from that control is already filled in.
        e.Form.Controls("刷新").performClick()

        OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table2", "固定资产管理_单据添加明细_Table1")
        '用户函数、控件对象、公共对象等的用法，请参考Foxtable帮助文档
        '教程：http://foxtable.com/help/topic0046.html
        '窗体控件：http://www.foxtable.com/help/topic0122.html
    End Sub
    ''' <summary>
    ''' 整理生产日期格式并保存
    ''' </summary>
    ''' <param name="e">用户操作、事件和数据</param>
    Public Sub AblgxL3doKsSoF8ap(ByVal e As Foxtable.ControlEventArgs)
        '自定义代码
        Dim sProduceDate As String
        ' Holds the year, month and day pieces of one value while it is rewritten.
        Dim sy As String
        Dim sm As String
        Dim sd As String
        For Each r As Row In Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")

            ' Turns each double space into a single space, so "m  5 y t" becomes "m 5 y t" and
            ' splits into four pieces. Three spaces in a row still leave an empty piece.
            sProduceDate = r.Item("sProduceDate").replace("  ", " ")
            ' Only values with four or more space-separated pieces are rewritten. A value this
            ' method has already rewritten has no spaces and is skipped if the button is clicked
            ' again.
            If sProduceDate.Split(" ").Length > 3 Then
                sy = sProduceDate.Split(" ")(2)
                sm = sProduceDate.Split(" ")(0)
                sd = sProduceDate.Split(" ")(1)
                ' Traced on "m 5 y t": sy is "y", sm is "m" and sd is "5", giving "y-m-05". The
                ' month piece stays as it was, and CInt raises an error if the day piece is not
                ' numeric.
                r.Item("sProduceDate") = sy & "-" & sm & "-" & Format(CInt(sd), "00")
            End If
        Next
        ' One save after the loop writes every rewritten row together.
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Save()

        '用户函数、控件对象、公共对象等的用法，请参考Foxtable帮助文档
        '教程：http://foxtable.com/help/topic0046.html
        '窗体控件：http://www.foxtable.com/help/topic0122.html
    End Sub
    ''' <summary>
    ''' 打开选人窗口组织人员  
    ''' </summary>
    ''' <param name="e">用户操作、事件和数据</param>
    Public Sub A949ppar67LkfTqtH(ByVal e As Foxtable.ControlEventArgs)
        '自定义代码
        OO_00oOO.Vars.Var("通用模块_传递窗口名称") = "代表管理_考勤通报管理"
        ' The source list and the receiving list hold the same four pipe-separated names in the
        ' same order. They are set before the Open call so the selection window can read them.
        OO_00oOO.Vars.Var("通用模块_传递数据来源字段") = "员工编号|员工姓名|部门名称|公司邮箱"
        OO_00oOO.Vars.Var("通用模块_传递控件接收字段") = "员工编号|员工姓名|部门名称|公司邮箱"
        OO_00oOO.Forms("代表管理_通报管理_选择人员").Open(Int32.MaxValue, Int32.MaxValue)
        '用户函数、控件对象、公共对象等的用法，请参考Foxtable帮助文档
        '教程：http://foxtable.com/help/topic0046.html
        '窗体控件：http://www.foxtable.com/help/topic0122.html
    End Sub

    Public Sub A0sngaKyuiTuuiwiy(ByVal e As Foxtable.ControlEventArgs)
        '自定义代码

        '用户函数、控件对象、公共对象等的用法，请参考Foxtable帮助文档
        '教程：http://foxtable.com/help/topic0046.html
        '窗体控件：http://www.foxtable.com/help/topic0122.html
    End Sub
    ''' <summary>
    ''' 点击跳转到发货数据管理
    ''' </summary>
    Public Sub AeoJQLWupDC9zZANo(ByVal e As Foxtable.ControlEventArgs)
        ' VB's Or does not short-circuit, so both permission checks run. Passing either one is
        ' enough to continue.
        If OO_00oOO.Functions.Execute("ZMQX", "商务_销售_商务销售管理_管理层") Or OO_00oOO.Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        ' When this function returns True the click does nothing. Any other result opens the
        ' window.
        If CBool(OO_00oOO.Functions.Execute("ZM禁止连击")) = True Then
        Else
            OO_00oOO.Forms("商务模块_流向管理新_发货数据管理").Show(Int32.MaxValue, Int32.MaxValue)
        End If
    End Sub

    Public Sub AgM1x5pIbt3ahhQiM(ByVal E As Foxtable.ControlEventArgs)

        ' A Static local keeps its value between calls and is shared by every form wired to this
        ' handler. It starts as Date.MinValue, so the first click always gets through.
        Static LastClickTime As Date = Nothing
        Dim ElapsedTime As TimeSpan
        ElapsedTime = Date.Now() - LastClickTime
        ' The time is stored before the check. Every click, including a rejected one, restarts the
        ' 1000 ms window, so steady rapid clicking keeps the form from opening.
        LastClickTime = Date.Now()

        If ElapsedTime.TotalMilliseconds < 1000 Then Exit Sub
        OO_00oOO.Forms("仓库管理").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub
    ''' <summary>
    ''' 跳转至动态数据权限控制表
    ''' </summary>
    Public Sub ANDuBNc5I7lPaLbj4(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("系统_运维管理_动态数据权限管理").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub Az3zSpTxlfsQIffJb(ByVal e As Foxtable.ControlEventArgs)
        Dim set_ctrl As String
        ' An upper bound of 34 gives 35 slots (0 to 34), all filled below. Each entry must be the
        ' name of a control on the form.
        Dim cname(34) As String
        cname(0) = "办事处名称"
        cname(1) = "备注"
        cname(2) = "差旅费"
        cname(3) = "城市"
        cname(4) = "代表工号"
        cname(5) = "代表姓名"
        cname(6) = "电话费"
        cname(7) = "非凭卡消费金额"
        cname(8) = "负责人工号"
        cname(9) = "负责人姓名"
        cname(10) = "合计"
        cname(11) = "卡号"
        cname(12) = "扣款"
        cname(13) = "年"
        cname(14) = "培训费用"
        cname(15) = "其他"
        cname(16) = "百分比"
        cname(17) = "区域"
        cname(18) = "上月扣款"
        cname(19) = "市内交通"
        cname(20) = "维护费_办事处房租"
        cname(21) = "维护费_办事处其他费用"
        cname(22) = "维护费_市场维护费"
        cname(23) = "信息费"
        cname(24) = "医院"
        cname(25) = "月"
        cname(26) = "月份"
        cname(27) = "单据张数"
        cname(28) = "原报销金额"
        cname(29) = "一级营销中心审核"
        cname(30) = "二级财务专员审核"
        cname(31) = "三级财务主管审核"
        cname(32) = "营销中心备注"
        cname(33) = "财务专员备注"
        cname(34) = "出纳实际支付"
        For Each set_ctrl In cname
            e.Form.Controls(set_ctrl).Enabled = True
        Next
        e.Form.Controls("Button1").Enabled = True
        ' Button6 is the only control this handler disables. Every other listed control is
        ' enabled.
        e.Form.Controls("Button6").Enabled = False
        e.Form.Controls("Button4").Enabled = True
        e.Form.Controls("Button2").Enabled = True
        e.Form.Controls("Button3").Enabled = True
        e.Form.Controls("Button7").Enabled = True
        e.Form.Controls("Button8").Enabled = True
    End Sub


    Public Sub ATXNlxMyddcw0snZ6(ByVal E As Foxtable.ControlEventArgs)

        Dim stData, strValues As String
        stData = E.Sender.text '获取编辑文本
        strValues = stData.Split(",")(stData.Split(",").Length - 1).Trim  '根据逗号(,)分隔情况下取最后一个现场数据
        If strValues.Split("@").Length < 2 And Not strValues.Trim() = "" Then
            '--- 下面的代码用来匹配搜索当前员工信息 ------------------------------------
            E.Form.Controls("Panel1").visible = True
            '筛选员工
            OO_00oOO.Tables(E.Form.Name & "_Table1").Filter = "员工姓名 like '%" & EscapeLikeFilterText(strValues) & "%' or 公司邮箱 like '%" & EscapeLikeFilterText(strValues) & "%'"
        Else
            ' Also reached for blank input, so clearing the last entry hides the suggestion panel.
            E.Form.Controls("Panel1").visible = False
        End If

    End Sub



    Public Sub Aci4By9geXESyFH0i(ByVal E As Foxtable.ControlEventArgs)


    End Sub

    ''' <summary>
    ''' Builds a row filter for Table1 from the keyword box and the status box.
    ''' </summary>
    Public Sub A1pWO7hlebZsK8QIg(ByVal E As Foxtable.ControlEventArgs)
        Dim keyword As String = E.Form.Controls("para").Text
        Dim Status As String = E.Form.Controls("status").Text
        ' "1=1 " is a clause that is always true, so each optional clause can start with "and".
        ' With both boxes empty, every row is shown.
        Dim ss As String = "1=1 "
        If keyword <> "" Then
            Dim sName As String = EscapeLikeFilterText(keyword)
            ss += "and (no like '%" & sName & "%' or createStaffId like '%" & sName & "%' or createStaffName like '%" & sName & "%' or xtStaffName like '%" & sName & "%' or staffId like '%" & sName & "%' or staffName like '%" & sName & "%' or province like '%" & sName & "%' or city like '%" & sName & "%' ) "
        End If
        If Status <> "" Then
            ' Single quotes are doubled so a status containing ' cannot end the string literal
            ' early.
            ss += "and status='" & Status.Replace("'", "''") & "' "
        End If
        Foxtable.OO_00oOO.Tables(E.Form.Name & "_Table1").Filter = ss

    End Sub

    Public Sub A6da0FWRr4VjZ9Vqt(ByVal E As Foxtable.ControlEventArgs)
        Dim dt As Table = Foxtable.OO_00oOO.Tables(E.Form.Name & "_Table2")
        ' The control's value is converted to Integer, which keeps the LoadFilter expression
        ' numeric. The "a." prefix means the column is qualified by the alias "a" in the table's
        ' load query.
        Dim doctorId As Integer = E.Form.Controls("doctor_id").Value
        ' Load fetches the rows again using the new condition, so Table2 then holds only rows for
        ' this doctor_id.
        dt.DataTable.LoadFilter = "a.doctor_id =" & doctorId
        dt.DataTable.Load()
    End Sub

    ''' <summary>
    ''' Each of the four tables follows the same steps: set a load condition on fType, load, sort
    ''' newest first, then apply captions from two parallel arrays. The caption at index i goes to
    ''' the column at index i, so each pair of arrays must have the same length.
    ''' </summary>
    Public Sub AQJcDtv5nWTAPBolM(ByVal e As Foxtable.FormEventArgs)
        e.Form.Text = "各单据列表"

        '入库单
        Dim Table1 = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
        Table1.DataTable.LoadFilter = " a.fType = '入库单'"
        Table1.DataTable.Load()
        Table1.Sort = "createTime desc"

        Dim newSort_Table1() As String = {"formNum", "cInvName", "cInvStd", "cInvNum", "cInvUnit", "inStaffName", "cVenName", "cInvCompany", "source", "remarks", "createTime", "createStaffName", "cInvId"}
        Dim newHead_Table1() As String = {"入库单号", "物料名称", "规格", "数量", "单位", "入库人", "供应商", "所属公司", "来源", "备注", "入库日期", "操作人", "物料编号"}

        For i As Integer = 0 To newSort_Table1.Length - 1
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Cols(newSort_Table1(i)).Caption = newHead_Table1(i)
        Next
        ' BuildHeader runs after all captions are set, so the header is rebuilt once with the new
        ' captions.
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()

        '出库单
        Dim Table2 = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2")
        ' Filters on the document-type column, so each of the four tables holds one kind of
        ' document.
        Table2.DataTable.LoadFilter = "a.fType = '出库单'"
        Table2.DataTable.Load()
        Table2.Sort = "createTime desc"

        Dim newSort_Table2() As String = {"formNum", "cInvName", "cInvStd", "cInvNum", "cInvUnit", "outStaffName", "remarks", "createTime", "createStaffName", "cInvId"}
        Dim newHead_Table2() As String = {"出库单号", "物料名称", "规格", "数量", "单位", "出库人", "备注", "出库日期", "操作人", "物料编号"}

        For i As Integer = 0 To newSort_Table2.Length - 1
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").Cols(newSort_Table2(i)).Caption = newHead_Table2(i)
        Next
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").DataTable.BuildHeader()

        '移料单
        Dim Table3 = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table3")
        Table3.DataTable.LoadFilter = "a.fType = '移料单'"
        Table3.DataTable.Load()
        Table3.Sort = "createTime desc"

        Dim newSort_Table3() As String = {"formNum", "cInvName", "cInvStd", "cInvNum", "cInvUnit", "wName", "wKeeperNameIn", "remarks", "createTime", "createStaffName", "cInvId"}
        Dim newHead_Table3() As String = {"移料单号", "物料名称", "规格", "数量", "单位", "移入仓库", "移入仓库管理员", "备注", "出库日期", "操作人", "物料编号"}

        For i As Integer = 0 To newSort_Table3.Length - 1
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table3").Cols(newSort_Table3(i)).Caption = newHead_Table3(i)
        Next
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table3").DataTable.BuildHeader()

        '退库单
        Dim Table4 = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table4")
        Table4.DataTable.LoadFilter = " a.fType = '退库单'"
        Table4.DataTable.Load()
        Table4.Sort = "createTime desc"

        Dim newSort_Table4() As String = {"formNum", "cInvName", "cInvStd", "cInvNum", "cInvUnit", "inStaffName", "cVenName", "cInvCompany", "source", "remarks", "createTime", "createStaffName", "cInvId"}
        Dim newHead_Table4() As String = {"退库单号", "物料名称", "规格", "数量", "单位", "退库人", "供应商", "所属公司", "来源", "备注", "退库日期", "操作人", "物料编号"}

        For i As Integer = 0 To newSort_Table4.Length - 1
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table4").Cols(newSort_Table4(i)).Caption = newHead_Table4(i)
        Next
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table4").DataTable.BuildHeader()
    End Sub

    Public Sub A2G0VTNAjuj98kleL(ByVal E As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("进度条").Open(Int32.MaxValue, Int32.MaxValue)
        ' The bar is set to a fixed 50 before the sync runs. It shows only that work has started,
        ' not how far it has gone.
        Dim ProgressBar1 As Foxtable.WinForm.ProgressBar = Foxtable.OO_00oOO.Forms("进度条").Controls("ProgressBar1")

        ProgressBar1.Maximum = 100
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 50

        '自动同步入库单
        Foxtable.OO_00oOO.Functions.Execute("自动同步入库单")
        ' Close runs only after the sync function has returned.
        Foxtable.OO_00oOO.Forms("进度条").Close()
    End Sub

    Public Sub AYxoB3phLYFZSsKxP(ByVal E As Foxtable.FormEventArgs)
        ' Clears the flag that the other form event checks.
        Foxtable.OO_00oOO.Vars.Var("编辑器校验") = 0
    End Sub
    Public Sub A5jCZc4hmAmyEO5mo(ByVal E As Foxtable.FormEventArgs)
        ' The block runs only while the flag equals 1 and sets it back to 0 at the end, so each
        ' time the flag is set to 1 allows one pass.
        If Foxtable.OO_00oOO.Vars.Var("编辑器校验") = 1 Then
            If E.Form.Controls("离职类别").text = "劝退" Then
                E.Form.Controls("label8").visible = True
                E.Form.Controls("发起部门").visible = True
            Else
                E.Form.Controls("label8").visible = False
                E.Form.Controls("发起部门").visible = False
            End If

            Dim sResignCategoryContent1 As String
            sResignCategoryContent1 = E.Form.Controls("离职原因类别判断").text
            ' String.Contains compares ordinally, so Option Compare Text does not apply here.
            If sResignCategoryContent1.Contains("其他") Then
                E.Form.Controls("label12").visible = True
                E.Form.Controls("离职原因类别判断详细").visible = True
                ' Both branches copy the same category text into 離職原因. Only the visibility of the
                ' detail field differs between them.
                E.Form.Controls("离职原因").text = sResignCategoryContent1
            Else
                E.Form.Controls("label12").visible = False
                E.Form.Controls("离职原因类别判断详细").visible = False
                E.Form.Controls("离职原因").text = sResignCategoryContent1
            End If

            If E.Form.Controls("节点1是否需要收回第三方社保凭证").text = "否" Then
                E.Form.Controls("节点9是否收回第三方社保凭证").visible = False
                E.Form.Controls("button92").visible = False
                E.Form.Controls("Label25").visible = False
            Else
                ' Copies the stored answer from the current row of that table before showing the
                ' field.
                E.Form.Controls("节点9是否收回第三方社保凭证").text = OO_00oOO.Tables("G劳资模块_特殊销售再离职流程表_Table2").Current("节点9是否收回第三方社保凭证")
                E.Form.Controls("节点9是否收回第三方社保凭证").visible = True
                E.Form.Controls("button92").visible = True
                E.Form.Controls("Label25").visible = True
            End If
            Foxtable.OO_00oOO.Vars.Var("编辑器校验") = 0
        End If
    End Sub
    Public Sub A9b0HAeRLAdBhwleJ(ByVal E As Foxtable.ControlEventArgs)


    End Sub

    Public Sub A4leyWOJX7a18dZ7J(ByVal e As Foxtable.ControlEventArgs)
        ' Reuses button12's click logic instead of repeating it.
        e.Form.Controls("button12").performClick()
    End Sub
    Public Sub Ax5QnTmCiOE1uZhi2(ByVal e As Foxtable.FormEventArgs)
        ' Only a positive number is copied. With zero or a negative number, the id control keeps
        ' its existing value.
        If OO_00oOO.Vars.Var("窗口传递参数数字") > 0 Then
            e.Form.Controls("id").Value = OO_00oOO.Vars.Var("窗口传递参数数字")
        End If
    End Sub

    Public Sub AbYZJVybpPt7EYJfB(ByVal E As Foxtable.ControlEventArgs)
        ' Looks up the table by this form's name plus "_Table1", like the other handlers.
        Dim dt As Table = Foxtable.OO_00oOO.Tables(E.Form.Name & "_Table1")
        dt.AutoSizeRows(2) '自动调整行高
    End Sub

End Module
