' Event handlers for Foxtable forms that build filters from text boxes, load or clear table rows,
' set styles, captions and column widths, check permissions through the ZMQX function, and hand
' values between forms through the shared Vars key 窗口传递参数文本. Each handler works only on the form
' that raised it, finding its grids by the form name plus "_Table1" or "_Table2". Option Compare
' Text makes string comparisons such as `<> ""` and the page-title test ignore case.
Option Compare Text
Imports System.Math
Imports Foxtable
Imports Foxtable.Web
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions
Imports Foxtable.WinForm
Imports AesForJwm
Imports System.Web
Partial Public Module UserCode


    ''' <summary>
    ''' Runs when the year control changes. A non-empty year first triggers button1's click, then
    ''' the four button captions are rebuilt from the year and sMonth, for example 2024 and 3 give
    ''' 同步2024年3月考勤数据.
    ''' </summary>
    Public Sub A8G88qcNU1SQN95fN(ByVal e As Foxtable.ControlEventArgs)
        '自选文本窗体1
        If e.Sender.Value <> "" Then
            e.Form.Controls("button1").PerformClick()
        End If
        ' The captions are refreshed even when the year is empty, so they can read 同步年3月考勤数据.
        e.Form.Controls("同步考勤基础信息").Text = "同步" & e.Sender.Value & "年" & e.Form.Controls("sMonth").Value & "月考勤数据"
        e.Form.Controls("计算调休单").Text = "计算" & e.Sender.Value & "年" & e.Form.Controls("sMonth").Value & "月调休单数据"
        e.Form.Controls("计算请假单").Text = "计算" & e.Sender.Value & "年" & e.Form.Controls("sMonth").Value & "月请假单数据"
        e.Form.Controls("计算差旅单").Text = "计算" & e.Sender.Value & "年" & e.Form.Controls("sMonth").Value & "月差旅单数据"

    End Sub

    Public Sub Agtp7xdF9iH99XaS7(ByVal e As Foxtable.ControlEventArgs)
        '请确定文本框编号
        '请在下面编写事件代码(VB.Net语法)，可使用智能感知
        e.Sender.ComboList = Foxtable.OO_00oOO.Functions.Execute("获取下拉有效年", 2018)
    End Sub

    Public Sub ACEgQN3iK9Njh8txf(ByVal e As Foxtable.ControlEventArgs)
        '请确定文本框编号
        '请在下面编写事件代码(VB.Net语法)，可使用智能感知
        e.Form.Controls("textbox1").text = Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").GetColVisibleWidth()

    End Sub

    Public Sub AVyweu13S0q414AW0(ByVal e As Foxtable.FormEventArgs)
        '请在下面编写事件代码(VB.Net语法)，可使用智能感知
        e.Form.Controls("belongedYear").value = Now.addmonths(-1).Year
        e.Form.Controls("belongedMonth").value = Now.addmonths(-1).Month
        ' Styles are registered by name on 流向数据导入内部表 so rows can refer to them by that name.
        Foxtable.OO_00oOO.DataTables("流向数据导入内部表").AddUserStyle("匹配失败", Color.Red, Color.White)
        Foxtable.OO_00oOO.DataTables("流向数据导入内部表").AddUserStyle("直供", Color.Lime, Color.Black)
        Foxtable.OO_00oOO.DataTables("流向数据导入内部表").AddUserStyle("价格为零", Color.Red, Color.White)
        Dim dTab As Foxtable.Table = Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1")
        ' The argument alternates column name and width, for example 年 is 44 wide and 导入结果 is 150.
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").SetColVisibleWidth("年|44|月|27|省份|42|配送商业|166|二级分销|159|三级分销|220|畅迪1号|43|畅迪2号|43|畅迪3号|43|畅迪4号|43|畅迪5号|43|匹配客户编号|63|客户类型|60|价税合计|70|价格1号|52|价格2号|52|价格3号|52|价格4号|52|价格5号|52|返利金额汇总|98|返利1号|52|返利2号|52|返利3号|52|返利4号|52|返利5号|52|客户匹配结果|70|三级分销匹配结果|70|返利匹配结果|70|匹配终端|220|匹配终端来源|70|endId|70|导入结果|150")
        dTab.Cols("畅迪1号").Caption = "畅迪_1号"
        dTab.Cols("畅迪2号").Caption = "畅迪_2号"
        dTab.Cols("畅迪3号").Caption = "畅迪_3号"
        dTab.Cols("畅迪4号").Caption = "畅迪_4号"
        dTab.Cols("畅迪5号").Caption = "畅迪_5号"
        dTab.Cols("价格1号").Caption = "价格_1号"
        dTab.Cols("价格2号").Caption = "价格_2号"
        dTab.Cols("价格3号").Caption = "价格_3号"
        dTab.Cols("价格4号").Caption = "价格_4号"
        dTab.Cols("价格5号").Caption = "价格_5号"
        dTab.Cols("返利1号").Caption = "返利_1号"
        dTab.Cols("返利2号").Caption = "返利_2号"
        dTab.Cols("返利3号").Caption = "返利_3号"
        dTab.Cols("返利4号").Caption = "返利_4号"
        dTab.Cols("返利5号").Caption = "返利_5号"
        ' BuildHeader runs after every caption is set so the header is built from the new
        ' captions.
        dTab.DataTable.BuildHeader()
    End Sub

    Public Sub AyXwzrOSaXCwHUvxi(ByVal e As Foxtable.ControlEventArgs)
        '请在下面编写事件代码(VB.Net语法)，可使用智能感知
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Save
    End Sub

    ''' <summary>
    ''' Reads a value another form left in the shared 窗口传递参数文本 variable.
    ''' </summary>
    Public Sub A8THD5WhPR9cmJdez(ByVal e As Foxtable.FormEventArgs)
        '判断窗体传递参数
        If Foxtable.OO_00oOO.Vars("窗口传递参数文本") <> "" Then
            Dim value As String = foxtable.OO_00oOO.Vars("窗口传递参数文本")
            e.Form.Controls("员工编号").text = value
            ' The variable is cleared once used, so a later open of this form without a new value
            ' leaves 员工编号 alone.
            foxtable.OO_00oOO.Vars("窗口传递参数文本") = "" '然后赋上空值
            ' 所属区域 is made read-only only when a value was passed in.
            e.Form.Controls("所属区域").ReadOnly = Foxtable.BooleanEnum.[True]
        End If

    End Sub

    Public Sub AFejCWT78yyGVl2zG(ByVal e As Foxtable.ControlEventArgs)
        '劳资_日常工作_特殊销售再离职流程表_劳资专员
        If Foxtable.OO_00oOO.Functions.Execute("ZMQX", "【劳资_日常工作_特殊销售再离职流程表_劳资专员】") Then
            MsgBox("请前往人员档案中发送离职通知")
        Else
            MessageBox.Show("当前的操作人不是你,无权操作!")
        End If
    End Sub

    Public Sub ArUWiwn1H2qBiop6h(ByVal e As Foxtable.ControlEventArgs)
        '判断是否是所选页
        If e.Sender.SelectedPage.Text = "修改记录" Then
            ' The control value is converted to Integer before being joined into the load filter.
            Dim resourceId as Integer= e.Form.Controls("resourceId").value
            Dim dTable As Foxtable.Table = Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table2")
            dTable.DataTable.LoadFilter = "resourceId =" & resourceId
            dTable.DataTable.Load(True, Nothing)
        End If
    End Sub

    Public Sub AwS18lENOcotZtj1C(ByVal e As Foxtable.FormEventArgs)
        '点刺重新安排绩效_导入表隐藏列 + 增加列
        Dim dTab As Foxtable.Table = Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1")
        '隐藏所有表头
        For Each tCol As Col In dTab.Cols
            tCol.Visible = False
        Next
        dTab.DataTable.DataCols.Add("员工编号", GetType(String), 20)
        dTab.DataTable.DataCols.Add("员工姓名", GetType(String), 50)
        dTab.DataTable.DataCols.Add("总分", GetType(Integer), 20)
        dTab.DataTable.DataCols.Add("导入结果", GetType(String), 50)
        dTab.DataTable.DeleteFor("")
    End Sub

    Public Sub A7hUmW9ELX05rGNHp(ByVal e As Foxtable.ControlEventArgs)
        '请在下面编写事件代码(VB.Net语法)，可使用智能感知
        Foxtable.OO_00oOO.Forms("物料管理_物料卡片_新增物料").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AvIyK3S3D7uoI82BK(ByVal e As Foxtable.FormEventArgs)
        ' The sort and named styles are set before button4 is clicked at the end of this handler,
        ' so they are already in place when that click runs.
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Sort = "入职日期 desc"
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.AddUserStyle("可编辑", Color.Orange, Color.Black)
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.AddUserStyle("离职", Color.Red, Color.Black)
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.AddUserStyle("无用", Color.Gray, Color.Black)
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.AddUserStyle("差异", Color.Orange, Color.Black)
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.AddUserStyle("劳务合同", Color.PapayaWhip, Color.Black)
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.AddUserStyle("实习协议", Color.Wheat, Color.Black)
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.AddUserStyle("锁定", Color.Pink, Color.Black)
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.AddUserStyle("灰色", Color.Gray, Color.Black)

        Dim tree As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        ' isnull turns missing contract types and staff identities into 无, so such staff fall
        ' under a 无 node instead of being dropped. Only rows with moneyBeClear = 0 are read.
        Dim sql As String = "select distinct isnull(a.劳动合同类型,'无') as 所属公司,isnull(a.职员身份,'无') as 职员身份,isnull(b.socialSecurityType,'无数据') as 社保类型 from 基础档案_员工 a left join lyg_hr_payment_basic b on a.员工编号 = b.staffId where a.moneyBeClear = 0 group by a.劳动合同类型,a.职员身份,b.socialSecurityType"
        Dim dtTree As Foxtable.DataTable = Foxtable.OO_00oOO.Functions.Execute("DataTableSQLSelect", "精武门最高数据源", sql, False)
        ' The tree has two levels, 所属公司 and then 职员身份, built from the distinct pairs the query
        ' returns.
        tree.BuildTree(dtTree, "所属公司|职员身份", "", "")
        '表头中文函数
        Foxtable.OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        e.Form.Controls("button4").performClick()
    End Sub

    Public Sub AmykJKkFBMwAvb2xm(ByVal e As Foxtable.ControlEventArgs)
        ' An empty search box sets the filter to blanks, which clears it.
        If e.Form.Controls("TextBox1").text = "" Then
            Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Filter = "  " '清空筛选条件
        Else
            ' Single quotes in the input are doubled, so a'b becomes a''b and the filter text
            ' stays well formed. A row matches when any of the four columns contains the text.
            Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Filter = "一级  Like '%" & CStr(e.Form.Controls("TextBox1").text).Replace("'", "''") & "%' or 二级  like '%" & CStr(e.Form.Controls("TextBox1").text).Replace("'", "''") & "%' or 三级  like '%" & CStr(e.Form.Controls("TextBox1").text).Replace("'", "''") & "%' or 医院  like '%" & CStr(e.Form.Controls("TextBox1").text).Replace("'", "''") & "%'       " '设置筛选条件
        End If
    End Sub

    Public Sub AYuunluWR8IX8ku6d(ByVal e As Foxtable.ControlEventArgs)
        Dim dTable As Foxtable.Table = Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1")
        '设置筛选条件
        dTable.DataTable.LoadFilter = "beDel =0 and 员工编号='" & CStr(e.Form.Controls("员工编号").text).Replace("'", "''") & "'"
        '下载数据
        dTable.DataTable.Load(True, Nothing)
    End Sub

    Public Sub AsOMJdPjhvkYhCQ41(ByVal e As Foxtable.ControlEventArgs)
        '商务_流向点击清空
        Foxtable.OO_00oOO.Tables.Item("内部_商务流向_原始流向").DataTable.DeleteFor(" _Identify is not null")
    End Sub

    Public Sub ANP0BcDa50mJmtCie(ByVal e As Foxtable.ControlEventArgs)

        '查看权限验证:评估&绩效待评&进度跟踪&考勤异常  劳资专员、劳资主管
        If Foxtable.OO_00oOO.Functions.Execute("ZMQX", "劳资_评估_新员工胜任度评估_劳资") Then
            '查看全部考评
            Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.LoadFilter = " _Identify is not null"
            Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.Load(True, Nothing)
            Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Sort = "入职日期 desc"
        Else
            MessageBox.Show("您好,您没有查看全部考评的权限,请联系管理员!")
        End If
    End Sub

    Public Sub ACzDFQLtxuGoWvcwx(ByVal e As Foxtable.ControlEventArgs) '物料不良_买家查询
        ' The search text is trimmed and its quotes are doubled before it is placed inside like
        ' patterns.
        Dim text As String = CStr(e.Form.Controls("a").text).Trim().Replace("'", "''")
        Dim str As String
        If text = "" Then
        Else
            Dim list As String() = New String(2) {"订单号", "患者姓名", "医生姓名"}
            For Each item As String In list
                str = str & " or " & item & " like '%" & text & "%'"
            Next
            ' Removes the leading " or " one step at a time: Trim leaves "or 订单号 like …",
            ' Trim("o") leaves "r 订单号 like …", and Trim("r") leaves " 订单号 like …". The trailing
            ' quote stops any trimming at the end.
            str = "(" & str.Trim().Trim("o"c).Trim("r"c) & ")"
        End If
        Dim shop As String = CStr(e.Form.Controls("shop").text).Replace("'", "''")
        If shop = "" Then
        Else
            ' When the search text was empty, str was never assigned, and VB treats Nothing as
            ' equal to "", so the shop condition becomes the whole filter.
            If str = "" Then
                str = "配送药店 = '" & shop & "'"
            Else
                str = str & " and 配送药店 =" & "'" & shop & "'"
            End If
        End If
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Filter = str
    End Sub

    Public Sub Auja7aU1FIbij4ZFJ(ByVal e As Foxtable.ControlEventArgs)
        '请在下面编写事件代码(VB.Net语法)，可使用智能感知
        e.Form.Controls("button2").performClick()
    End Sub

    Public Sub AosR71kmrzOla6rsU(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("内勤模块_费用管理_T费计算").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub Av1dHTbGDlrWu6JZl(ByVal e As Foxtable.ControlEventArgs)
        ' "窗口传递参数文本"
        Foxtable.OO_00oOO.Vars("窗口传递参数文本") = e.Form.Controls("sYear").Value & "|" & e.Form.Controls("sMonth").Value
        Foxtable.OO_00oOO.Forms("点刺_查询异常市场").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AmiXv6sxrZMWDUajx(ByVal e As Foxtable.ControlEventArgs)
        '请确定文本框编号
        '请在下面编写事件代码(VB.Net语法)，可使用智能感知
        Dim str As String
        ' With an empty box every column is matched by like '%%', so the filter keeps rows where
        ' any of these columns has a value.
        Dim text As String = CStr(e.Form.Controls("para").Text).Replace("'", "''")
        Dim strList As String() = New String(6) {"cSOCode", "customerName", "product", "batchNo", "shipmentNo", "logistics", "trackingNo"}
        For Each item As String In strList
            str = str & " or " & item & " like '%" & text & "%'"
        Next
        ' Strips the leading " or " in the same three steps as the buyer search above, leaving a
        ' chain of seven like tests joined by or.
        str = str.Trim().Trim("o"c).Trim("r"c)
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Filter = str
    End Sub

    Public Sub AJnuoWZ1qYWwrBkiN(ByVal e As Foxtable.ControlEventArgs)
        '请在下面编写事件代码(VB.Net语法)，可使用智能感知
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").AddNew()
    End Sub

    Public Sub AYIgdZFXIvgGeYzrD(ByVal e As Foxtable.ControlEventArgs)
        '请在下面编写事件代码(VB.Net语法)，可使用智能感知
        Foxtable.OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Sort = "员工编号 desc"
    End Sub


    Public Sub Au4QZN3b27zzdxgaG(ByVal e As Foxtable.ControlEventArgs)
        ' A quantity of zero or less stops here with a message.
        If e.Form.Controls("数量").value <= 0 Then
            MsgBox("请填写要出库的数量")
        Else
            ' The limit depends on the unit chosen: the second-unit maximum when 选择第二单位 is
            ' checked, otherwise the main-unit maximum.
            If e.Form.Controls("选择第二单位").checked Then
                If e.Form.Controls("数量").value > e.Form.Controls("第二单位最大值").value Then
                    MsgBox("出库数量超过库存数量,无法出库")
                    Return
                End If
            Else
                If e.Form.Controls("数量").value > e.Form.Controls("主单位最大值").value Then
                    MsgBox("出库数量超过库存数量,无法出库")
                    Return
                End If
            End If
            Dim drId As Foxtable.DataRow
            Dim dtId As Foxtable.DataTable = Foxtable.OO_00oOO.DataTables("物料管理子表") '流转履历
            '定义insert字段列表数组
            Dim NewList() As String = {"物料编号", "名称", "规格型号", "CAS", "批号", "是否批次相关", "单位类别", "单位", "数量", "生产厂家", "存放位置"}
            '定义字段取值数组（要插入表单内部表的具体数值）
            drId = dtId.AddNew(1)  '添加新的流转记录
            '一个数组赋值
            For Each Field As String In NewList
                drId(Field) = e.Form.Controls(Field).value
            Next
            ' The form closes only after every field has been copied into the new row.
            e.Form.Close
        End If
    End Sub

End Module
