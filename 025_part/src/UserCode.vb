Option Compare Text
Imports Foxtable
Imports System.Windows.Forms

''' <summary>
''' Option Compare Text, set above this module, makes =, &lt;&gt;, &gt; and the other string
''' comparison operators here ignore case. That covers the txt &gt; "" checks in the menu preparers,
''' the blank-cell test in the workbook converter and the Filter &gt; "" and Sort &gt; "" tests in
''' the updater. Handlers share state only through OO_00oOO members such as Vars, CurrentTable,
''' Forms and the ribbon collections. Apart from the updater's Static locals, the module declares no
''' fields.
''' </summary>
Public Module UserCode

#Region " 保存视图 "

    ''' <summary>
    ''' Ribbon toggles and check boxes like this one change no state here; they only raise
    ''' RibbonControlChanged for the current table.
    ''' </summary>
    Public Sub AqvyNpN6bef9lsNJs(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        ' The event carries only the table and the event type, not the control that changed. A
        ' listener for RibbonControlChanged therefore has to read control states itself. The same
        ' one-line body is reused by several toggles and check boxes in this module.
        OO_00oOO.RaiseSystemEvent(OO_00oOO.CurrentTable, SystemEventTypeEnum.RibbonControlChanged)
    End Sub


    Public Sub ADfydCPMRcEzy40ZQ(ByVal e As Foxtable.RibbonCheckBoxEventArgs)
        ' Check-box twin of the toggle handler above. Both raise the same event with the same two
        ' arguments, so a listener cannot tell from the event which control fired.
        OO_00oOO.RaiseSystemEvent(OO_00oOO.CurrentTable, SystemEventTypeEnum.RibbonControlChanged)
    End Sub


    Public Sub ALB7q3thNxzUN9kbS(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Syscmd commands take no table or column argument here. They act on whatever the platform
        ' treats as current at the moment of the click, which is why none of these handlers looks
        ' up a table first.
        Syscmd.Table.SaveTableView()
    End Sub


    Public Sub ADfXH3DwJKXHRtLpN(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Opens the ribbon menu designer. The same call is bound to two more handlers further
        ' down, so all three buttons behave the same.
        Syscmd.Project.DesignRibbonMenu()
    End Sub




#End Region

#Region " 返回 "
    Public Sub APa42KJaQ2wgCk0tL(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        ' Each state-filter toggle passes one StateFilterEnum value. The state submenu handler
        ' further down reads the table's StateFilter back, and that value decides which of its six
        ' items appears pressed.
        Syscmd.Filter.StateFilter(StateFilterEnum.Default)
    End Sub
#End Region

#Region " 修改状态的显示 "
    Public Sub AHfKk2XfFCAQBNIAV(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        ' Modified, UnChanged, Original, ModifiedOriginal and Added, together with Default, are
        ' the six values the state submenu checks. The submenu finds each item by the enum
        ' member's name, so a new state value here also needs a menu item with that exact key.
        Syscmd.Filter.StateFilter(StateFilterEnum.Modified)
    End Sub


    Public Sub AtwgNkz3s34Zjr7EK(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        Syscmd.Filter.StateFilter(StateFilterEnum.UnChanged)
    End Sub


    Public Sub AwTN2OWL3RlEBLvMG(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        Syscmd.Filter.StateFilter(StateFilterEnum.Original)
    End Sub


    Public Sub ATZziPpdADa4k930i(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        Syscmd.Filter.StateFilter(StateFilterEnum.ModifiedOriginal)
    End Sub

    Public Sub Amn8qJetpXIRBesEo(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        Syscmd.Filter.StateFilter(StateFilterEnum.Added)
    End Sub

    Public Sub AlhoErGCtOxEFw8Fn(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Opens the timers editor. Two more handlers further down make the same call.
        Syscmd.Project.EditMyTimers()
    End Sub


    Public Sub AgMriW8FuwfhHzpWn(ByVal e As Foxtable.RibbonCheckBoxEventArgs)
        ' Another check box on the same RibbonControlChanged path. The event args are not read.
        OO_00oOO.RaiseSystemEvent(OO_00oOO.CurrentTable, SystemEventTypeEnum.RibbonControlChanged)
    End Sub


    Public Sub AJHWZVJOtvF1wkpkl(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon Hide for the current column. Another ribbon handler and two context-menu handlers
        ' further down make the same Column.Hide call.
        Syscmd.Column.Hide()
    End Sub


    Public Sub APdqU0aFXlkxj5zon(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.OuterTableManager()
    End Sub


    Public Sub AsIjzLMlQmY2GnDWU(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context-menu MoveRight for a column. A ribbon handler and another context handler
        ' further down call the same Column command. Table.MoveRight belongs to the table command
        ' group and is a separate command.
        Syscmd.Column.MoveRight()
    End Sub


    Public Sub APMC1GtM1cczVLlKq(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The month handlers differ only in the number passed, 1 to 12, and most have both a
        ' ribbon and a context-menu version. The quarter handlers follow the same pattern with 1
        ' to 4.
        Syscmd.Filter.FilterByMonth(1)
    End Sub

    Public Sub AaIRSVCYRhGuvRQTn(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The month handlers are not in numeric order in this file, and ribbon and context
        ' versions are far apart. Find them by the number passed, not by position.
        Syscmd.Filter.FilterByMonth(3)
    End Sub

    Public Sub AW17tpsrT07efsVua(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' One of three separate subtotal commands bound in this module, next to ToggleSubtotalMode
        ' and NewSubtotalMode further down.
        Syscmd.Table.SetSubtotalMode()
    End Sub

    Public Sub Apsi7ExEdshOvL1hr(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(4)
    End Sub


    Public Sub AqOHD1g6gBaqe0Pmi(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Table.MoveLeft is a table-group command. The column MoveLeft handlers call
        ' Column.MoveLeft, a different command.
        Syscmd.Table.MoveLeft()
    End Sub


    Public Sub Avf2cD0UxaOVedc6X(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.QueryManager()
    End Sub

    Public Sub AosNlquf72QWkLbqV(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(5)
    End Sub

    Public Sub AUctgV3qFHi03apWH(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(6)
    End Sub


    Public Sub AglVo9a7IOzfq0ul0(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' A separate command from Row.Delete, Column.Delete and Edit.Delete, which are bound
        ' elsewhere in this module.
        Syscmd.Table.Delete()
    End Sub


    Public Sub AhbKQsmlkqe4uwCL8(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.ViewCode()
    End Sub


    Public Sub AXrYINlTlVjj1TiM6(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Print handlers return without a current table because they call CurrentTable directly.
        If OO_00oOO.CurrentTable Is Nothing Then Return
        ' The print handlers differ only in which method they call and in its two Boolean
        ' arguments. This one passes False, True to DirectPrint. The others use False, False and
        ' True, False.
        OO_00oOO.CurrentTable.DirectPrint(False, True)

    End Sub


    Public Sub AF9sKayrPaEwIn1PE(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.NewWordTemplate()
    End Sub


    Public Sub ASoM1haYjrkxfPZHL(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.FormDesigner()
    End Sub


    Public Sub ACUjfYMuBav7dxz3E(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Equal(True) and Equal(False) are bound to different items, ribbon and context alike. The
        ' flag's effect lies inside Syscmd.Filter, so when items are rebound each one must keep
        ' its argument.
        Syscmd.Filter.Equal(True)
    End Sub


    Public Sub AyCxPyBWHHv2I97fL(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim temp = "https://inv-veri.chinatax.gov.cn/"
        ' A web address passed as File is handed to the shell, which opens it in the default
        ' browser. Nothing waits for the browser.
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub

#End Region
    Public Sub A339aEIcxg3sLRIBS(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Same launcher pattern as the handler above. Each click creates a new Process, sets File
        ' to an address and calls Start. No reference is kept, so nothing here can close what was
        ' opened.
        Dim temp = "http://mail.client.example"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub
    Public Sub AktN0YI8ic0JvAsaW(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The form opens only when ZMQX returns True for this key; otherwise the refusal message
        ' is shown. The other permission handlers follow the same shape with their own key and
        ' form.
        Dim permission As Boolean
        ' Functions.Execute returns an Object. Assigning it straight to the Boolean relies on
        ' implicit conversion, which needs Option Strict Off. A result of Nothing converts to
        ' False, so a function that returns nothing counts as a refusal.
        permission = OO_00oOO.Functions.Execute("ZMQX", "劳资_考勤_节假日管理_打开")
        If permission = True Then
            ' Most permission handlers call Open and then Show on the same form. A few call Show
            ' alone.
            OO_00oOO.Forms("节假日管理").Open()
            OO_00oOO.Forms("节假日管理").Show()
        Else
            ' Every permission handler uses this same refusal literal, except the one further down
            ' that calls MsgBox with its own shorter text.
            MessageBox.Show("您没有执行该项操作的权限!")
            Exit Sub
        End If
    End Sub


    Public Sub A0JZ7bHwxnEQyMmrw(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim temp = "http://www.client.example"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub

    Public Sub ApfaxTfQD6r8sAy4L(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim cmd As New Foxtable.Process()
        ' The address ends in a .zip file name. It is handed to the shell like any other web
        ' address, and this code neither waits for nor checks what the browser does with it.
        cmd.File = "http://www.vendor.example/jingwumen/update2.zip"
        cmd.Start()
    End Sub

    Public Sub AEelfsiwKqnqPJS8d(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim temp = "http://fanyi.baidu.com/"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub
    Public Sub AyZJODbSSqcYZurtv(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context-menu version of Column.Modify. A ribbon handler further down makes the same
        ' call.
        Syscmd.Column.Modify()
    End Sub


    Public Sub AS4cd5xJca4oXf5lq(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.Backup("", False)
    End Sub


    Public Sub ATgb755byRdFnSaEG(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Quarter 3 from the ribbon. The quarter handlers, like the month ones, are scattered, so
        ' find them by the number passed.
        Syscmd.Filter.FilterByQuarter(3)
    End Sub


    Public Sub ACmE92HNgrKpstFho(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Three handlers in this module make this same CommandWindow call.
        Syscmd.Project.CommandWindow()
    End Sub


    Public Sub AtgEcpdCGVmcd3S7f(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Row.Load is separate from Table.Load and Project.Load, which are bound further down.
        Syscmd.Row.Load()
    End Sub


    Public Sub AJRc3h0tnpDmfH2If(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.SameDay()
    End Sub


    Public Sub Ag77BBgEdiCaUY8Re(ByVal e As Foxtable.RibbonSplitButtonEventArgs)
        ' Handles the split button's own click with the same AddDataColumn command that a plain
        ' ribbon button and a context command further down also call.
        Syscmd.Column.AddDataColumn()
    End Sub


    Public Sub AJgncRjqUcOu7U0xV(ByVal e As Foxtable.RibbonSplitButtonEventArgs)
        ' Row.Refresh from a split button. Two context commands further down make the same call.
        Syscmd.Row.Refresh()
    End Sub


    Public Sub AJlamMDqNiykaVPR2(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim permission As Boolean
        permission = OO_00oOO.Functions.Execute("ZMQX", "生产_监管码_监管码导入_打开")
        If permission = True Then
            ' Unlike most permission handlers, only Show is called here, with no Open before it.
            OO_00oOO.Forms("监管码导入").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
            Exit Sub
        End If
    End Sub


    Public Sub A2degX3nAk49h1xNg(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.ExcelVBCode()
    End Sub

#Region " 剪贴板部分 "


#Region " 查看并打印 "
    Public Sub AtQzmRFQuQMMseNOi(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        ' Same current-table guard as the other print handlers. DirectPrint gets False, False
        ' here.
        OO_00oOO.CurrentTable.DirectPrint(False, False)
    End Sub


    Public Sub AbZdcrC40QwEidokn(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Row.UnLock()
    End Sub


    Public Sub AnNZzFhB2E74CvR0L(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Edit.Reject()
    End Sub


    Public Sub ADRro3ZnBCaRN6ZDu(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.UnHide()
    End Sub


    Public Sub AuUx5eC9qfDg8kbA9(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Contains()
    End Sub


    Public Sub ARUfw1KUyg0o2lWLB(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.NotContains()
    End Sub


    Public Sub Ap2UP8RaRsXWyoqT1(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.NotBetween()
    End Sub


    Public Sub At53nu9ZiZcHozTYG(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.RelationFilter()
    End Sub


    ''' <summary>
    ''' Flips AllowEdit on the data column behind the selected grid column. ColSel below 0 means no
    ''' column is selected.
    ''' </summary>
    Public Sub A78OiYOAXluGzolou(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        ' ColSel is a grid column index. Cols(ColSel).DataCol reaches the data column behind it,
        ' so the flag is set on the data column rather than on the grid column.
        If OO_00oOO.CurrentTable.ColSel < 0 Then Exit Sub
        Dim col As DataCol = OO_00oOO.CurrentTable.Cols(OO_00oOO.CurrentTable.ColSel).DataCol
        ' Example: AllowEdit True becomes False on one click and True again on the next. The
        ' table-wide AllowEdit toggle further down is a separate flag and is not touched here.
        col.AllowEdit = Not col.AllowEdit
    End Sub

#End Region


#End Region

#Region " 数据部分 "
#Region " 第一行"

    Public Sub AAU2fN5omjR3NceLY(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Left alignment. The Center and Right handlers sit in another region, and each passes its
        ' own TextAlignEnum value to the same command.
        Syscmd.Column.ChangeTextAlign(TextAlignEnum.Left)
    End Sub


#End Region

#Region " 第三行 "

    Public Sub AqWCtpcezndvsSeqH(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' InsertExpressionColumn and AddExpressionColumn are separate commands. Each is bound here
        ' in a ribbon version and a context version.
        Syscmd.Column.InsertExpressionColumn()
    End Sub


    Public Sub AwPXecCKqW9c5pQ0L(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Second ribbon UnHide handler. The first is in the print region above, and both make the
        ' same call.
        Syscmd.Column.UnHide()
    End Sub

#End Region

#Region " 第四行 "
    Public Sub ALY4HKOTHQAgkS6tO(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.ChangeTextAlign(TextAlignEnum.Center)
    End Sub


    Public Sub AzcAVvl8eDL7jeB0y(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.ChangeTextAlign(TextAlignEnum.Right)
    End Sub


#End Region

#Region " 第二行 "

    Public Sub AQjyIB3oRRMufKFBu(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Row.MoveUp from the ribbon. Two context handlers further down make the same call.
        Syscmd.Row.MoveUp()

    End Sub

    Public Sub ACFNR7s2rZPs9qhZZ(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        ' Print with True, False. One more ribbon handler further down passes the same arguments.
        OO_00oOO.CurrentTable.Print(True, False)
    End Sub


    Public Sub A9sPLgE7NLJ3Gl2tI(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        ' This handler and the next pass identical arguments, so their two buttons print the same
        ' way.
        OO_00oOO.CurrentTable.Print(False, False)
    End Sub

    Public Sub AKcgp5hyd3TO3aLik(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        OO_00oOO.CurrentTable.Print(False, False)
    End Sub
#End Region

#Region " 分组和汇总 "
    Public Sub AH9wlJCoTRT1oj5I4(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.AddDataColumn()
    End Sub


    Public Sub AiFSW1OttsXVBXpEK(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.ExcelReportManager()
    End Sub


    Public Sub ACS9pVClviPFBE8a7(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.WordReportManager()
    End Sub

    Public Sub AayoUf3QttKj0V7Sz(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' FormDesigner is bound to three handlers in this module, all making this same call.
        Syscmd.Project.FormDesigner()
    End Sub


    Public Sub A1MgyyCBd4ODOMIme(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim temp = "http://www.client.example"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub

#End Region


#End Region


    Public Sub AOgdJpJNkJoo50rEG(ByVal e As Foxtable.RibbonButtonEventArgs)
        '打开帮助窗口
        OO_00oOO.ShowHelpWindow()
    End Sub


    Public Sub AaNCSTIFF7VBqXwTk(ByVal e As Foxtable.RibbonButtonEventArgs)
        '统一过滤方案
        Syscmd.Filter.MoreThan(False)
    End Sub


    ''' <summary>
    ''' MoreThan(True) here and MoreThan(False) in the handler above are bound to different buttons.
    ''' Context-menu versions of both appear further down.
    ''' </summary>
    Public Sub A4VIFKLyXiFOTlYf5(ByVal e As Foxtable.RibbonButtonEventArgs)
        '统一过滤方案
        Syscmd.Filter.MoreThan(True)
    End Sub


    Public Sub AS1dTXARXIrSd6RRJ(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon copy. A context handler further down makes the same Edit.Copy call. Table.Copy,
        ' also bound in this module, is a different command.
        Syscmd.Edit.Copy()
    End Sub


    Public Sub AYbZJQm3l22khxZrA(ByVal e As Foxtable.RibbonButtonEventArgs)

        '统一过滤方案
        Syscmd.Filter.FilterByMonth(11)

    End Sub


    Public Sub A8dvc4vKr6V002zmh(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context version of HideSameValues. A ribbon handler further down makes the same call.
        Syscmd.Filter.HideSameValues()
    End Sub


    ''' <summary>
    ''' NotMoreThan comes in four bindings: False and True for the ribbon, False and True for the
    ''' context menu.
    ''' </summary>
    Public Sub ADcXeCbGs6Db9m0VQ(ByVal e As Foxtable.RibbonButtonEventArgs)
        '统一过滤方案
        Syscmd.Filter.NotMoreThan(False)
    End Sub


    Public Sub AMkGu7Mbkg3e79XKj(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.Initialize()
    End Sub

    Public Sub AGhXes8aqTIiU3Mzp(ByVal e As Foxtable.ContextCommandEventArgs)
        '添加表达式列
        Syscmd.Column.AddExpressionColumn()
    End Sub


    Public Sub AIvV1I1zazZxILiwT(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon SameMonth. A context handler further down makes the same call.
        Syscmd.Filter.SameMonth()
    End Sub


    Public Sub AlIYiQn3M6AwoiB58(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim permission As Boolean
        permission = OO_00oOO.Functions.Execute("ZMQX", "常用工具_通讯_销售通讯录_打开")
        If permission = True Then
            OO_00oOO.Forms("销售通讯录").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
            Exit Sub
        End If
    End Sub

    Public Sub AApZ6VKxF3esx15bD(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim permission As Boolean
        ' Key and form name are independent strings. ZMQX only ever sees the key, so renaming the
        ' form does not change which permission gates it.
        permission = OO_00oOO.Functions.Execute("ZMQX", "商务_领料_点刺领料_打开")
        If permission = True Then
            OO_00oOO.Forms("商务模块_畅点领料").Open()
            OO_00oOO.Forms("商务模块_畅点领料").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
            Exit Sub
        End If
    End Sub
    Public Sub A5PfDUNAbtHdB4gP3(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Column.MoveLeft from the context menu. One more context handler and one ribbon handler
        ' make the same call.
        Syscmd.Column.MoveLeft()
    End Sub


    Public Sub A4XwROIYHkyo5SvnR(ByVal e As Foxtable.ContextCommandEventArgs)
        '将隐藏的列标题还原
        Syscmd.Column.UnHide()
    End Sub

    ''' <summary>
    ''' Ribbon NotEndsWith. A context handler further down makes the same call.
    ''' </summary>
    Public Sub A21zBDxcyewHyg7ap(ByVal e As Foxtable.RibbonButtonEventArgs)
        '统一过滤方案
        Syscmd.Filter.NotEndsWith()
    End Sub


    Public Sub ACXdR4QHZPF3SO4nS(ByVal e As Foxtable.RibbonButtonEventArgs)
        '统一过滤方案
        Syscmd.Filter.EndsWith()
    End Sub

    ''' <summary>
    ''' Context Hide. The same Column.Hide call is bound to two ribbon handlers and one more context
    ''' handler.
    ''' </summary>
    Public Sub AMjTD0rNUfsUZUM8A(ByVal e As Foxtable.ContextCommandEventArgs)
        '隐藏列标题
        Syscmd.Column.Hide()
    End Sub


    Public Sub ADUTU5AnbXJmoZqQ6(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' SwitchUser is bound to four ribbon handlers in this module, all making this same call.
        Syscmd.Project.SwitchUser()
    End Sub


    Public Sub ACjnnDsAW8R3wRHUN(ByVal e As Foxtable.RibbonButtonEventArgs)

        Syscmd.Table.ChangeFont()

    End Sub


    Public Sub AP2poRL4lWIsgeUEd(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Project.VBCode is bound to three handlers in this module.
        Syscmd.Project.VBCode()
    End Sub

    ''' <summary>
    ''' This handler and the next make the same Column.UnLock call from two context items.
    ''' </summary>
    Public Sub AA8sSFaI8P94NHp8M(ByVal e As Foxtable.ContextCommandEventArgs)
        '取消锁定选定列
        Syscmd.Column.UnLock()
    End Sub



    Public Sub ApypR0qiRmAxvwDPH(ByVal e As Foxtable.ContextCommandEventArgs)
        '取消锁定选定列
        Syscmd.Column.UnLock()
    End Sub


    ''' <summary>
    ''' NotLessThan appears with True and False in both ribbon and context bindings. Each button
    ''' keeps its own argument.
    ''' </summary>
    Public Sub AEs1BqDlU47B5VR6s(ByVal e As Foxtable.RibbonButtonEventArgs)
        '统一过滤方案
        Syscmd.Filter.NotLessThan(True)
    End Sub

    Public Sub Ak2KjNq6lqv3CslXB(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.NotEndsWith()
    End Sub
    ''' <summary>
    ''' Context UnFreeze. One more context handler and two ribbon handlers make this call. Freeze is
    ''' bound the same way.
    ''' </summary>
    Public Sub A5JYDczSeqJXaW5YC(ByVal e As Foxtable.ContextCommandEventArgs)
        '取消冻结列
        Syscmd.Column.UnFreeze()
    End Sub

    Public Sub Ai2wYustlSGQU5M3T(ByVal e As Foxtable.ContextCommandEventArgs)
        '添加冻结窗格，冻结当前列
        Syscmd.Column.Freeze()
    End Sub
    ''' <summary>
    ''' Runs each time the state submenu opens, so the pressed states always reflect the current
    ''' table's filter at that moment.
    ''' </summary>
    Public Sub APRL0W2AqWwbvuEIs(ByVal e As Foxtable.RibbonMenuButtonEventArgs)
        '状态筛选子菜单打开时更新各个状态筛选按钮的选择状态
        Dim menu As RibbonMenu.MenuButton = e.MenuButton, filter As StateFilterEnum

        ' With no current table, filter keeps the enum's default value, and the pressed states
        ' reflect that default rather than any table.
        If OO_00oOO.CurrentTable IsNot Nothing Then filter = OO_00oOO.CurrentTable.StateFilter


        ' Each line compares first, then assigns: Pressed = (filter = Added). At most one of the
        ' six items ends up pressed.
        CType(menu.Items("Added"), RibbonMenu.ToggleButton).Pressed = filter = StateFilterEnum.Added
        ' Each item is found by the StateFilterEnum member's own name, so menu keys must match the
        ' enum names. CType assumes each item is a ToggleButton and throws InvalidCastException if
        ' an item with that key is another kind of control.
        CType(menu.Items("Modified"), RibbonMenu.ToggleButton).Pressed = filter = StateFilterEnum.Modified
        CType(menu.Items("UnChanged"), RibbonMenu.ToggleButton).Pressed = filter = StateFilterEnum.UnChanged
        CType(menu.Items("Original"), RibbonMenu.ToggleButton).Pressed = filter = StateFilterEnum.Original
        CType(menu.Items("ModifiedOriginal"), RibbonMenu.ToggleButton).Pressed = filter = StateFilterEnum.ModifiedOriginal
        ' Example: a table whose StateFilter is Modified leaves only the Modified item pressed and
        ' releases Default and the other four.
        CType(menu.Items("Default"), RibbonMenu.ToggleButton).Pressed = filter = StateFilterEnum.Default
    End Sub


    ''' <summary>
    ''' CurrentTable is read without a null check, so this expects a current table when the menu
    ''' opens.
    ''' </summary>
    Public Sub AJFUu6cZopgiCGJQX(ByVal e As Foxtable.ContextMenuEventArgs)
        '根据当前表格是否是关联表设置停靠设置是否显示
        e.ContextMenu.Items("DockSetting").Visible = OO_00oOO.CurrentTable.IsRelation
    End Sub


    Public Sub ANWAlVxXWhk8nctqt(ByVal e As Foxtable.RibbonButtonEventArgs)

        Syscmd.Column.DataToExp()

    End Sub


    Public Sub AoxzptCCqSCiq5GRH(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon Row.Lock. Two context handlers make the same call. Row.UnLock is bound likewise
        ' once on the ribbon and twice in context menus.
        Syscmd.Row.Lock()
    End Sub

    Public Sub AzcgoudADgFObQY3R(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon SameYear. A context handler further down makes the same call.
        Syscmd.Filter.SameYear()
    End Sub


    Public Sub AhEcPdZk1hfHPzqqo(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(10)
    End Sub

    Public Sub AtIDae6VhD4MEJzej(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(8)
    End Sub


    Public Sub A7qVT0yTWCdufWteF(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(9)
    End Sub


    Public Sub AFewZ2FOdWHsHoP7L(ByVal e As Foxtable.RibbonButtonEventArgs)


    End Sub


    Public Sub Am9vHbCEKtoIFnrQ2(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.MoveLeft()
    End Sub


    Public Sub APHl6MwNjZCifnHyC(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.Lock()
    End Sub


    Public Sub Axrt5VKdNM3ZLQeAf(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.Lock()
    End Sub



    Public Sub ASVPKkBSprkFoUFNQ(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context Null filter. A ribbon handler below makes the same call. NotNull has one binding
        ' of each kind further down.
        Syscmd.Filter.Null()
    End Sub


    Public Sub AXJ9XtbrRtVxLOL2B(ByVal e As Foxtable.RibbonButtonEventArgs)


        Syscmd.Filter.Null()
    End Sub


    Public Sub ATnsCBhUYDJCqsCUc(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.Lock()
    End Sub

    Public Sub A7lpe1PiOKpktg29K(ByVal e As Foxtable.ContextCommandEventArgs)
        '取消冻结列
        Syscmd.Column.UnFreeze()
    End Sub


    Public Sub A9LOz7j57orqxbLIJ(ByVal e As Foxtable.RibbonButtonEventArgs)


        ' ShowUnqiueValues is used as named. A context handler further down makes the same call.
        Syscmd.Filter.ShowUnqiueValues()
    End Sub

    Public Sub ApBIAWnTw0qKeL7H8(ByVal e As Foxtable.RibbonButtonEventArgs)
        '统一过滤方案
        Syscmd.Filter.Unequal(True)
    End Sub

#Region " 排序和筛选按钮 "

#End Region

    Public Sub A12b5sd594obXB08D(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Table.Load. Project.Load, bound further down, is a different command.
        Syscmd.Table.Load()
    End Sub

    Public Sub Ac48L6PEdI7Kqj5tZ(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Table.MoveRight is a table-group command, separate from the Column.MoveRight handlers.
        Syscmd.Table.MoveRight()
    End Sub




    Public Sub ANyVySJm8QP7b5PYy(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon SameWeek. A context handler further down makes the same call.
        Syscmd.Filter.SameWeek()

    End Sub

    Public Sub ASrZetrS3G3CD1B9n(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.AddDataColumn()
    End Sub

    Public Sub AEXHRXlKQxC50CSGS(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Quarter 1 from the context menu. The ribbon quarter-1 handler is further down.
        Syscmd.Filter.FilterByQuarter(1)
    End Sub


    Public Sub Aoxqdhk5Cu8B7vLeQ(ByVal e As Foxtable.RibbonButtonEventArgs)
        '统一过滤方案
        Syscmd.Filter.SameHour()

    End Sub


    Public Sub AYqFkVPWA7oVhqvWt(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.DesignRibbonMenu()
    End Sub


    Public Sub A3Rqvmr4i6gQleApt(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(12)
    End Sub


    Public Sub Am3iARKkYWCNum0dp(ByVal e As Foxtable.RibbonButtonEventArgs)

        ' Three cross-table commands are bound in this module: NewCrossTable here,
        ' BuildCrossTable, and RebuildCrossTable, which has two handlers.
        Syscmd.Table.NewCrossTable()

    End Sub


    Public Sub AJwNCyLWEpu3FnHMl(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The load tree is set on MainTable, not on CurrentTable. The call goes to the main table
        ' whichever table is current.
        OO_00oOO.MainTable.SetLoadTree()
    End Sub


    Public Sub AzDI03jqiot4Ro4g5(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Also targets MainTable. The filter-tree pair further down does the same.
        OO_00oOO.MainTable.OpenLoadTree()
    End Sub


    Public Sub AebsgzkHsEXpwGqQx(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim temp = "http://mp.weixin.qq.com"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub


    Public Sub AZiZkK3UMuR9e6Fgq(ByVal e As Foxtable.ContextCommandEventArgs)
        '取消排序
        Syscmd.Sort.UnSort()
    End Sub


    Public Sub AFMeE85FnCfd6qxA3(ByVal e As Foxtable.RibbonButtonEventArgs)

        ' Ribbon EditExpression. A context handler further down makes the same call.
        Syscmd.Column.EditExpression()

    End Sub


    Public Sub A9REvpEQF62g7EwVT(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context NotContains. The ribbon version sits in the print region above.
        Syscmd.Filter.NotContains()
    End Sub


    Public Sub AcBWp50L54j8t3NvF(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context Like. A ribbon handler further down makes the same call. NotLike has one binding
        ' of each kind.
        Syscmd.Filter.Like()
    End Sub


    Public Sub Ap0j1NVOc6zNsuv7e(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Row.AddNew from the context menu. Two more context handlers, one ribbon button and one
        ' split button make the same call.
        Syscmd.Row.AddNew()
    End Sub


    Public Sub AYreMbxvCOHCiH0ig(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon Cut. A context handler further down makes the same Edit.Cut call.
        Syscmd.Edit.Cut()
    End Sub


    Public Sub Aairy50Mz25vxBur4(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context Row.Clone. One more context handler and one ribbon handler make the same call.
        Syscmd.Row.Clone()
    End Sub


    Public Sub AZhmsZgDSPcTmHeWD(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' FunctionManager is bound to three ribbon handlers in this module.
        Syscmd.Project.FunctionManager()
    End Sub


    Public Sub A6UvNjf8Uak9bF5hr(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context DockSetting. Whether this item shows at all is decided by the two context-menu
        ' opening handlers, which test the table's relations.
        Syscmd.Table.DockSetting()
    End Sub


    Public Sub AzB5kt1KCzKM40kWk(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Expression()
    End Sub


    Public Sub AaoJQ3ahW9XeLy69f(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' ToggleSubtotalMode is bound to two ribbon handlers.
        Syscmd.Table.ToggleSubtotalMode()
    End Sub


    Public Sub ARuEQKrjU3RdvMBeE(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        ' PrintSetting is guarded like the print handlers. A second guarded handler further down
        ' makes the same call.
        OO_00oOO.CurrentTable.PrintSetting()

    End Sub


    Public Sub AcaHrQhI00LxCHphw(ByVal e As Foxtable.ContextCommandEventArgs)

        ' Context SameMinute. A ribbon handler above, in the menu region, makes the same call.
        Syscmd.Filter.SameMinute()
    End Sub


    Public Sub AEtDNw7SlplE7nSTj(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Month 6 from the context menu. The ribbon month-6 handler is near the top of the file.
        Syscmd.Filter.FilterByMonth(6)
    End Sub


    Public Sub A11VFUHZ348oVeZoY(ByVal e As Foxtable.RibbonButtonEventArgs)

        ' Ribbon SameQuarter. A context handler further down makes the same call.
        Syscmd.Filter.SameQuarter()


    End Sub


    Public Sub ApF4zctUpzglil9Zw(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.ReSubtotal()
    End Sub


    Public Sub AVlRO4cxxraYfloiD(ByVal e As Foxtable.RibbonButtonEventArgs)

    End Sub


    Public Sub ADAyTc0RKPLmZGEVq(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.FunctionManager()
    End Sub


    Public Sub AwnbFZLuparszwIO1(ByVal e As Foxtable.ContextCommandEventArgs)
        ' FilterBoolean(True) and FilterBoolean(False) each have one ribbon and one context
        ' binding.
        Syscmd.Filter.FilterBoolean(True)
    End Sub


    Public Sub ASKkvS9QryMDBfKM3(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.HideSameValues()
    End Sub


    Public Sub AwjQalWpmOyAbvQeS(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' A ribbon group event handler further down makes the same ModifyLookAndFeel call.
        Syscmd.Table.ModifyLookAndFeel()
    End Sub


    Public Sub AVEhyGWFDfSxb8RI7(ByVal e As Foxtable.RibbonButtonEventArgs)

        ' ToggleGrandTotal is bound to two handlers. SetGrandTotal, bound further down, is a
        ' separate command.
        Syscmd.Table.ToggleGrandTotal()

    End Sub

    Public Sub AyRCsb11YHDIDRDWm(ByVal e As Foxtable.ContextCommandEventArgs)
        ' LockStatusFilter with False here. True and False each have one ribbon and one context
        ' binding.
        Syscmd.Filter.LockStatusFilter(False)
    End Sub


    Public Sub AzXfzui8jSMlmIair(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.Users()
    End Sub


    ''' <summary>
    ''' The argument type is written without the Foxtable prefix. Imports Foxtable makes
    ''' RibbonButtonEventArgs resolve to the same type the other handlers name in full.
    ''' </summary>
    Public Sub AFB2RxkVxpo1UIKKU(ByVal e As RibbonButtonEventArgs)

        '导出XML
        Syscmd.Table.ExportToXML()

    End Sub


    Public Sub AVrXPd6nsJYd6PCJt(ByVal e As ContextCommandEventArgs)
        ' Equal(False) is bound to two context handlers and two ribbon handlers in this module.
        Syscmd.Filter.Equal(False)
    End Sub


    Public Sub AABgqw0vaTJiGhcmk(ByVal e As RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        ' Print with False, True. One more ribbon handler further down passes the same arguments.
        OO_00oOO.CurrentTable.Print(False, True)
    End Sub

    Public Sub Ar3GYkzW2u46dk4ol(ByVal e As Foxtable.RibbonButtonEventArgs)

        Syscmd.Project.Redirect()
    End Sub


    Public Sub Am3SxpjjOMF3Srg2M(ByVal e As Foxtable.RibbonButtonEventArgs)

        Syscmd.Table.ToggleGrandTotal()

    End Sub


    Public Sub ASXA7HJ6PJMRhrI75(ByVal e As Foxtable.RibbonButtonEventArgs)

        Syscmd.Project.VBCode()

    End Sub


    Public Sub A7Sb2Fk6O5qwTpXLe(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.QuickMerge()
    End Sub


    Public Sub Aor05T2v31I3pqxSd(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' No ZMQX check runs here, and the form is shown without a preceding Open.
        OO_00oOO.Forms("系统_设置默认打印机").Show()
    End Sub

    Public Sub A9wYxxpXIQj6XRkxl(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.Clone()
    End Sub

    Public Sub AK3mzZMqWpOhlfo1n(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim permission As Boolean
        permission = OO_00oOO.Functions.Execute("ZMQX", "商务_基础资料_医药公司_打开")
        If permission = True Then
            OO_00oOO.Forms("商务模块_医药公司_联系方式").Open()
            OO_00oOO.Forms("商务模块_医药公司_联系方式").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
            Exit Sub
        End If
    End Sub


    Public Sub AbPYG0pKmmSbVmpRT(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context Advanced filter. A ribbon handler further down makes the same call.
        Syscmd.Filter.Advanced()
    End Sub


    Public Sub ASKCtcaup16zmjvnj(ByVal e As Foxtable.RibbonButtonEventArgs)

        Dim temp = "https://www.aliyun.com/"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()

    End Sub

#Region " 行删除 "


    Public Sub ADSgrCrlYwhtchPTl(ByVal e As Foxtable.ContextCommandEventArgs)


        ' Context Row.Delete. A ribbon handler below and another context handler further down make
        ' the same call.
        Syscmd.Row.Delete()

    End Sub


    Public Sub AmPsEVmU9ZCIAd3KI(ByVal e As Foxtable.RibbonButtonEventArgs)

        Syscmd.Row.Delete()

    End Sub
#End Region

#Region " 工程部分 "

#Region " 工程属性"

    Public Sub AVJoDE6zX2AyGes4e(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Project.ModifyProperty is separate from Table.ModifyProperty and Column.ModifyProperty,
        ' which are bound elsewhere.
        Syscmd.Project.ModifyProperty()
    End Sub


#End Region


#End Region


    Public Sub AM9KmZ7T3VB8vL2Mw(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Recyle is used as named.
        Syscmd.Table.Recyle()
    End Sub


#Region " 视图切换部分 "


    Public Sub AF2TwB0bE87WqkUjN(ByVal e As Foxtable.ContextCommandEventArgs)

        ' Context Between. A ribbon handler further down makes the same call. NotBetween has one
        ' binding of each kind.
        Syscmd.Filter.Between()

    End Sub


#End Region

#Region " 单元格设置 "

    Public Sub AMKeDZ1l4xLwrIkdM(ByVal e As Foxtable.RibbonCheckBoxEventArgs)
        ' Check box on the shared RibbonControlChanged path.
        OO_00oOO.RaiseSystemEvent(OO_00oOO.CurrentTable, SystemEventTypeEnum.RibbonControlChanged)
    End Sub

#End Region

#Region " 视图部分 "


#Region " 系统按钮 "

    Public Sub A1drDYaLZ7xpikayV(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.Equal(False)
    End Sub


    Public Sub AWwJi26pTdm5LB6r0(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.MoreThan(False)
    End Sub


    Public Sub AT2zGOZSX7aC0nnJX(ByVal e As Foxtable.ContextCommandEventArgs)

        ' Quarter 2 from the context menu. The ribbon quarter-2 handler is further down.
        Syscmd.Filter.FilterByQuarter(2)
    End Sub


#End Region

#End Region


#Region " 数据部分 "

#Region " 第二行 "

    Public Sub A2zLJ15xEzMN0brY0(ByVal e As Foxtable.RibbonButtonEventArgs)


        ' Month 2 from the ribbon. The context version is near the end of the file.
        Syscmd.Filter.FilterByMonth(2)

    End Sub

    ''' <summary>
    ''' Raises the data-column change event for the selected column only. Nothing happens without a
    ''' current table or a selected column.
    ''' </summary>
    Public Sub ArDBmzLPHJ63SdVMw(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' OrElse stops at the first true test, so ColSel is never read when CurrentTable is
        ' Nothing.
        If OO_00oOO.CurrentTable Is Nothing OrElse OO_00oOO.CurrentTable.ColSel < 0 Then Exit Sub
        Dim col As DataCol = OO_00oOO.CurrentTable.Cols(OO_00oOO.CurrentTable.ColSel).DataCol
        col.RaiseDataColChanged()
    End Sub


#End Region
#End Region

#Region " 根据菜单分类拆分的代码 "

#Region " 菜单定义代码 "


#Region " 菜单的右键菜单 "
    Public Sub A8xFCarwXTYRgzaFz(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.Freeze()
    End Sub


    Public Sub A3BMNjCouXQS6c7NW(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.MoreThan(True)
    End Sub


    Public Sub A7wYdOSEsBHsOvHci(ByVal e As RibbonButtonEventArgs)
        ' Written with the short RibbonButtonEventArgs name through Imports Foxtable. This is one
        ' of three CommandWindow bindings.
        Syscmd.Project.CommandWindow()
    End Sub


    Public Sub A8PAD7SJijfHNhmk8(ByVal e As Foxtable.RibbonButtonEventArgs)

        '统一过滤方案
        Syscmd.Filter.SameMinute()
    End Sub

#End Region


#End Region


#End Region


    Public Sub Ao6qZ9cYPPnU5lg8P(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context copy, the same Edit.Copy call as the ribbon handler above.
        Syscmd.Edit.Copy()
    End Sub

    Public Sub AvWac7l0CkrHaxE6E(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.SameHour()
    End Sub

    Public Sub AffVdaeN0MMAERj72(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.Lock()
    End Sub

    Public Sub A5sIpLvXYqSjeVGYR(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' NewSubtotalMode, the third of the separate subtotal commands bound in this module.
        Syscmd.Table.NewSubtotalMode()
    End Sub

    Public Sub A0V8lPbhu23FkEjY6(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.UnFreeze()
    End Sub

    Public Sub AYw43FclctZimSQYM(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Month 12 from the ribbon. The context version is above.
        Syscmd.Filter.FilterByMonth(12)
    End Sub

    Public Sub Av5DX1dvpbJ0t28kS(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Project.Import is separate from QuickImport, ImportFromXML and ImportFromText, which are
        ' each bound further down.
        Syscmd.Project.Import()
    End Sub

    ''' <summary>
    ''' Turns a payroll workbook into a pipe-delimited transfer text file, written next to the
    ''' workbook. Only the first sheet is read. Sheet columns 0 to 3 map in order onto 帐号, 姓名, 金额
    ''' and 工号, as listed in the fields array.
    ''' </summary>
    Public Sub ApkI2RnFDWikf1Rs0(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' All locals are declared up front and assigned only inside the permission branch, so a
        ' refusal never touches them.
        Dim dlg As OpenFileDialog
        Dim builder As DataTableBuilder
        Dim book As XLS.Book
        Dim folder As String
        Dim index As Integer
        Dim fields As String()
        Dim proc As Foxtable.Process
        Dim content As String = Nothing
        Dim sheet As XLS.Sheet
        Dim newRow As Row
        Dim permission As Boolean
        ' Nothing is built, read or written unless ZMQX returns True for this key; any other
        ' result only shows the refusal message.
        permission = OO_00oOO.Functions.Execute("ZMQX", "劳资_工资_建行代工转换_打开")
        If permission = True Then
            ' The column definitions here must match the fields array below in name and order.
            ' Text is capped at 32 characters for 帐号 and 姓名, 金额 is a Double and 工号 an Integer.
            builder = New DataTableBuilder("MZ_建行辅助工具表")
            builder.AddDef("帐号", GetType(String), 32)
            builder.AddDef("姓名", GetType(String), 32)
            builder.AddDef("金额", GetType(Double))
            builder.AddDef("工号", GetType(Integer))
            builder.Build(False)
            ' The helper table is built before the file dialog opens, so it exists even when the
            ' user cancels.
            dlg = New OpenFileDialog()
            ' .xls and .xlsx appear as two separate filter entries; the output name step below
            ' strips either extension.
            dlg.Filter = "EXCEL文件|*.xls|EXCEL文件|*.xlsx"
            ' Only an OK result continues. Cancel or closing the dialog goes to the 已取消 message,
            ' and nothing is read or written.
            If dlg.ShowDialog() = DialogResult.OK Then
                book = New XLS.Book(dlg.FileName)
                ' Only sheet 0 is converted; any other sheets in the workbook are ignored.
                sheet = book.Sheets(0)
                ' Redraw stays off while rows are added and is turned back on only after the loop,
                ' so the grid is not repainted for every row.
                OO_00oOO.Tables("MZ_建行辅助工具表").StopRedraw()
                ' fields is indexed by the sheet column number in the inner loop, so its order is
                ' the column mapping. Inserting a name shifts every later sheet column to a
                ' different table column.
                fields = New String() {"帐号", "姓名", "金额", "工号"}
                ' Reading starts at row 0, so every sheet row goes through the same test,
                ' including the first one. An empty sheet adds no rows.
                For rowIndex As Integer = 0 To sheet.Rows.Count - 1
                    ' A row is kept only when sheet column 1, the 姓名 column, is not empty. In VB
                    ' an empty or missing cell value compares equal to "", so blank spacer lines
                    ' are skipped.
                    If sheet(rowIndex, 1).Value <> "" Then
                        ' AddNew returns the new row of the helper table, which the inner loop
                        ' then fills one column at a time. The workbook itself is only read.
                        newRow = OO_00oOO.Tables("MZ_建行辅助工具表").AddNew()
                        For colIndex As Integer = 0 To fields.Length - 1
                            ' colIndex is both the sheet column and the index into fields, so
                            ' sheet column 2 always lands in 金额. Each value is turned into text
                            ' and trimmed before the typed column takes it.
                            newRow(fields(colIndex)) = Trim(CStr(sheet(rowIndex, colIndex).Value))
                        Next
                    End If
                Next
                ' Redraw resumes before the rows are read back, so the grid shows the loaded rows
                ' while the text is built.
                OO_00oOO.Tables("MZ_建行辅助工具表").ResumeRedraw()
                ' Sequence numbers start at 1 and follow the order of every row in the helper
                ' table, not the sheet row numbers.
                index = 1
                ' Records are built from the typed helper-table columns, not from the raw sheet
                ' text. Example: a 金额 cell holding " 3500.50 " is trimmed, stored in the Double
                ' column and written as 3500.5.
                For Each dataRow As Row In OO_00oOO.Tables("MZ_建行辅助工具表").Rows
                    ' content starts as Nothing, so the first record gets no leading line break.
                    ' Later records are joined with CRLF, and the file ends without a trailing
                    ' newline.
                    If content Is Nothing Then
                        ' Record layout is index|帐号|姓名|金额| with a trailing pipe; 工号 is loaded but
                        ' never written. Example: the first row with 金额 3500.5 becomes
                        ' 1|帐号|姓名|3500.5|.
                        content = index & "|" & dataRow("帐号") & "|" & dataRow("姓名") & "|" & dataRow("金额") & "|"
                    Else
                        ' Example with two rows: the text is 1|A1|N1|100| then CRLF then
                        ' 2|A2|N2|200|, with nothing after the second record.
                        content = content & vbCrLf & index & "|" & dataRow("帐号") & "|" & dataRow("姓名") & "|" & dataRow("金额") & "|"
                    End If
                    ' index goes up by one per record, so it always equals the record's position
                    ' in the file.
                    index = index + 1
                Next
                ' The file goes into the workbook's folder, named after the workbook without its
                ' extension. Example: pay\march.xlsx gives pay\march. ".xlsx" is removed before
                ' ".xls"; in the other order "march.xlsx" would leave "marchx". False replaces any
                ' existing file. Encoding.Default is the system ANSI code page, not UTF-8.
                OO_00oOO.FileSys.WriteAllText(OO_00oOO.FileSys.GetParentPath(dlg.FileName) & "\" & OO_00oOO.FileSys.GetName(dlg.FileName).Replace(".xlsx", "").Replace(".xls", ""), content, False, System.Text.Encoding.Default)
                ' The row count covers every row in the helper table, but the sum adds only rows
                ' whose 帐号 is not empty, so the two figures can describe different sets of rows.
                MessageBox.Show("本次转换数据" & OO_00oOO.Tables("MZ_建行辅助工具表").Rows.Count & "条,合计金额" & OO_00oOO.Tables("MZ_建行辅助工具表").Compute("Sum(金额)", " 帐号 <>''"))
                ' MessageBox.Show is modal, so this message waits until the count-and-sum one is
                ' closed. Example for that one: rows of 100, 200 and 50 where the 50 row has an
                ' empty 帐号 report 3 rows and a total of 300.
                MessageBox.Show("文件已生成")
                ' The folder is opened through the shell so the generated file is visible straight
                ' away.
                folder = OO_00oOO.FileSys.GetParentPath(dlg.FileName)
                proc = New Foxtable.Process()
                proc.File = folder
                proc.Start()
            Else
                ' A cancelled dialog gets only this message. The helper table built above is left
                ' as it is.
                MessageBox.Show("已取消")
            End If
        Else
            ' Refusal shows the shared message before anything is built or read.
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub

    Public Sub A8RcjtJYRWTk2Rhkq(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' LessThan comes in False and True bindings for both the ribbon and the context menu.
        Syscmd.Filter.LessThan(False)
    End Sub

    Public Sub AmrOpKZpp6h5WJnah(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' SerialFill is separate from RepeatFill, which is bound further down.
        Syscmd.Edit.SerialFill()
    End Sub

    Public Sub AtESUZ3dtjPSrLHcG(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon NotStartsWith. A context handler further down makes the same call. StartsWith has
        ' one binding of each kind.
        Syscmd.Filter.NotStartsWith()
    End Sub

    Public Sub AI49eQe2Ewc2eSY94(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Quarter 4 from the context menu. The ribbon quarter-4 handler is further down.
        Syscmd.Filter.FilterByQuarter(4)
    End Sub

    Public Sub AvFdCjK9uxUa3bbdg(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.QuickExport()
    End Sub

    Public Sub AKR69SKIXmxfExGqj(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.Hide()
    End Sub

    Public Sub Aa1x9F1JplLQ95FHC(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.NotLessThan(False)
    End Sub

    Public Sub AfJeWHg4YAauQfhTb(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Month 3 from the context menu. The ribbon month-3 handler is near the top of the file.
        Syscmd.Filter.FilterByMonth(3)
    End Sub

    Public Sub AOqNMF8ruqdf8DKaj(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim permission As Boolean
        ' The refusal branch here has no Exit Sub. The If already ends the method, so the result
        ' matches the handlers that have one.
        permission = OO_00oOO.Functions.Execute("ZMQX", "系统_维护_登录日志_打开")
        If permission = True Then
            OO_00oOO.Forms("登录日志").Open()
            OO_00oOO.Forms("登录日志").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub

    Public Sub AXCxi3wXNIZ2ceUYa(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.Create()
    End Sub

    Public Sub AR7s9ZbuKkE8o3gNX(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.NotNull()
    End Sub

    Public Sub AZz5mz9iERfzGbsjN(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Edit.Delete()
    End Sub

    Public Sub AZv8LbsZgJOs9FFh2(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.Modify()
    End Sub

    Public Sub ArbTrZfgIbeANwyYh(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' ExportToExcel is bound to two ribbon handlers.
        Syscmd.Project.ExportToExcel()
    End Sub

    Public Sub AXZ1rEEEwejrsAALu(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.CommandWindow()
    End Sub

    Public Sub AvHOPtfKTAbRE6cLO(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        OO_00oOO.RaiseSystemEvent(OO_00oOO.CurrentTable, SystemEventTypeEnum.RibbonControlChanged)
    End Sub

    ''' <summary>
    ''' Ribbon version of the comparison relabeling. Other column types keep the labels from the
    ''' last opening.
    ''' </summary>
    Public Sub AZV4PiqANKhMWczsO(ByVal e As Foxtable.RibbonMenuButtonEventArgs)
        ' The method assumes a current table with a selected column when the menu opens, since tbl
        ' and ColSel are used directly.
        Dim tbl As Table = OO_00oOO.CurrentTable
        Dim menu As RibbonMenu.MenuButton = e.MenuButton
        Dim col As Col = tbl.Cols(tbl.ColSel)
        ' The four items are looked up by key and cast to Button, so the keys must match the
        ' menu's item names.
        Dim lessButton As RibbonMenu.Button = CType(menu.Items("Less"), RibbonMenu.Button)
        Dim lessOrEqualButton As RibbonMenu.Button = CType(menu.Items("LessOrEqual"), RibbonMenu.Button)
        Dim moreButton As RibbonMenu.Button = CType(menu.Items("More"), RibbonMenu.Button)
        Dim moreOrEqualButton As RibbonMenu.Button = CType(menu.Items("MoreOrEqual"), RibbonMenu.Button)
        ' Date is tested before numeric, so a column for which both checks hold gets the date
        ' labels.
        If col.IsDate() Then
            ' These labels end in ... and carry no value. The two full preparers write the current
            ' cell's text into the comparison labels instead.
            lessButton.Text = "早于..."
            moreButton.Text = "晚于..."
            lessOrEqualButton.Text = "不晚于..."
            moreOrEqualButton.Text = "不早于..."
        ElseIf col.IsNumeric() Then
            lessButton.Text = "小于..."
            moreButton.Text = "大于..."
            lessOrEqualButton.Text = "不大于..."
            moreOrEqualButton.Text = "不小于..."
        End If
    End Sub

    Public Sub AhG9huuBW1YwtAp2Q(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon Ascending. Two context handlers make the same call. Descending has one ribbon
        ' binding and two context bindings.
        Syscmd.Sort.Ascending()
    End Sub

    Public Sub Ai2gDXUZ85RJ3ZDAx(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Row.AddNews(-1)
    End Sub

    Public Sub Awe2xMkb3kby7dqio(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Sort.Descending()
    End Sub

    Public Sub AguieGWy6L23lAZnb(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon Column.Width. A context handler further down makes the same call. Row.Height is
        ' bound the same way.
        Syscmd.Column.Width()
    End Sub

    Public Sub ABabeXa5ZiDw2l0nI(ByVal e As Foxtable.RibbonSplitButtonEventArgs)
        ' InsertDataColumn from a split button. A context handler and a plain ribbon button make
        ' the same call.
        Syscmd.Column.InsertDataColumn()
    End Sub

    Public Sub AWG0eV0E938f5v6LA(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.FilterBoolean(False)
    End Sub

    Public Sub ADc49Yks6KRsBC4lr(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.ModifyOuterDataSource()
    End Sub

    Public Sub Ad4rWDdHqvOq5D4Io(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Row.Height()
    End Sub

    Public Sub AQ3CQI7ZQbw2EQeiM(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon MoveDown. Two context handlers make the same call.
        Syscmd.Row.MoveDown()
    End Sub

    Public Sub AekcmD89JPJYGQvZV(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Unequal(True) has one ribbon and one context binding. Unequal(False) has two of each.
        Syscmd.Filter.Unequal(True)
    End Sub

    Public Sub Ae4BBMpkV0A8NQw77(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.SaveAs()
    End Sub

    Public Sub AULHTt5PZyUDuRDmu(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.ModiStructure()
    End Sub

    Public Sub A4Yn0zXcAKAyPFTJ9(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.SameDay()
    End Sub

    Public Sub AsLmDMVGMVnr3S19l(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.Version()
    End Sub

    Public Sub AwWbTRLyM4RAHTNMb(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' BuildCrossTable, one of the three separate cross-table commands.
        Syscmd.Table.BuildCrossTable()
    End Sub

    Public Sub AzZLYch7IT17serLL(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.Delete()
    End Sub

    Public Sub AuDGxoSF0yYJx6N3E(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' ToggleMergeMode is bound to two ribbon handlers. SetMergeMode, further down, is a
        ' separate command.
        Syscmd.Table.ToggleMergeMode()
    End Sub

    Public Sub AQyV6HWTSPfglAS6W(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.Equal(True)
    End Sub

    Public Sub AQShIoBUirbuRv0el(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' NewExcelTemplate is separate from OpenExcelTemplate. The Word template pair is bound the
        ' same way.
        Syscmd.Project.NewExcelTemplate()
    End Sub

    Public Sub AYwtVcgl9W5dQ6Vt9(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.FilterBoolean(True)
    End Sub

    Public Sub AfhOD0ziZF2z87Cds(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' HideSelectedRows is separate from HideUnSelectedRows, which is bound further down.
        Syscmd.Row.HideSelectedRows()
    End Sub

    Public Sub Am4ZfpRg1sGxJU0Xt(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.InsertDataColumn()
    End Sub

    Public Sub An3mxiBLVedknddAq(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' RepeatFill is separate from SerialFill, which is bound above.
        Syscmd.Edit.RepeatFill()
    End Sub

    Public Sub AYQfSbXll4xmB7BTg(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.Hide()
    End Sub

    Public Sub AfwNjWg9kKno2OJPU(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context Row.Insert. One more context handler and one ribbon handler make the same call.
        Syscmd.Row.Insert()
    End Sub

    Public Sub Af2hjLz6IVIisb2Py(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.Freeze()
    End Sub

    Public Sub Au0N2UtDdukGkdx7z(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' SetFileWatcher is separate from SetDeviceWatcher, which is bound further down.
        Syscmd.Project.SetFileWatcher()
    End Sub

    Public Sub A5H6cv13udSVd8WkA(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.NotLessThan(False)
    End Sub

    Public Sub AhqyIjGp8ZkgmFGbQ(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.StartsWith()
    End Sub

    Public Sub AIaXunQm7Ccux8AiY(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.MoveRight()
    End Sub

    Public Sub A7iShSehCDXsTg1AC(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.FilterByQuarter(2)
    End Sub

    Public Sub AHISfecEM73lItrDP(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.StartsWith()
    End Sub

    Public Sub ATBZOc0IPeTAV0dMI(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.Delete()
    End Sub

    Public Sub AiWWMZK6o3ryZteBb(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.FunctionManager()
    End Sub

    Public Sub Ar6xzeOk145MNDuo2(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Sort.Descending()
    End Sub

    Public Sub Ax0tGOqFz69Zlz33V(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.CodeReportManager()
    End Sub

    Public Sub AU6QqPYPBFILRtlGT(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' This handler and the next both call EditMyTimers, as does one near the top.
        Syscmd.Project.EditMyTimers()
    End Sub

    Public Sub A51256WOfGREVsnSy(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.EditMyTimers()
    End Sub

    Public Sub Ag0dadte8bCBpbGaP(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.Contains()
    End Sub

    Public Sub AtvIP29e5nys9S6wg(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Like()
    End Sub

    Public Sub AYneFOpOg808oPZSf(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.SwitchUser()
    End Sub

    Public Sub AxPKIjS1tSSU25cOY(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The filter tree is opened on MainTable rather than on CurrentTable. SetFilterTree,
        ' further down, also targets MainTable.
        OO_00oOO.MainTable.OpenFilterTree()
    End Sub

    Public Sub Ar70cpVFADlUhotc0(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.MoveUp()
    End Sub

    Public Sub AZwPq3alvdWUsGQ80(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.Unequal(False)
    End Sub

    Public Sub AM3Jp99shiaxCU2JO(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.UnFilter()
    End Sub

    Public Sub AVWi5CdmvpKtCJMF0(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.EndsWith()
    End Sub

    Public Sub AM3EUWTrzD254I7DH(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.EditExpression()
    End Sub

    ''' <summary>
    ''' Shows the twelve module tabs and hides 显示主菜单. This list must stay identical to the one in
    ''' the hide handler.
    ''' </summary>
    Public Sub AkozdoiiXjOGbHV16(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The twelve keys appear in the same order as in the hide handler, which makes the two
        ' lists easy to compare line by line.
        OO_00oOO.RibbonTabs("常用工具").Visible = True
        OO_00oOO.RibbonTabs("销售协调").Visible = True
        OO_00oOO.RibbonTabs("商务").Visible = True
        OO_00oOO.RibbonTabs("行政").Visible = True
        OO_00oOO.RibbonTabs("招聘").Visible = True
        OO_00oOO.RibbonTabs("劳资").Visible = True
        OO_00oOO.RibbonTabs("生产").Visible = True
        OO_00oOO.RibbonTabs("财务").Visible = True
        OO_00oOO.RibbonTabs("证券").Visible = True
        OO_00oOO.RibbonTabs("系统").Visible = True
        OO_00oOO.RibbonTabs("个人").Visible = True
        OO_00oOO.RibbonTabs("销售专用").Visible = True
        ' Example: after the hide handler runs, this handler restores all twelve tabs and hides
        ' 显示主菜单 again.
        OO_00oOO.QAT.Items("显示主菜单").Visible = False
    End Sub

    Public Sub AWRH4yWME3gOg1qYl(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.ImportFromXML()
    End Sub

    Public Sub AywJEdjkNQulFqRSN(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.MergeFromText()
    End Sub

    Public Sub AyB1s4ttmtOianOqo(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.SetFunctionColumn()
    End Sub

    Public Sub ARNBssP81OXFJ804s(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        ' The updater sets the pressed state of the SortAndFilter Toggle button from the table's
        ' filter, sort and back-end filter state on its own, without reading this click.
        Syscmd.Table.ToggleSortAndFilter()
    End Sub

    Public Sub AiekN05zgLGshsuVS(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.UnLock()
    End Sub

    Public Sub Ac3F0czw8iP9azU6G(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.MoveDown()
    End Sub

    Public Sub AUzQ3iKLlc55t7XIi(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' BuildChart is called on CurrentTable directly rather than through Syscmd.
        OO_00oOO.CurrentTable.BuildChart()
    End Sub

    Public Sub AruXkzoJ2HMlloDSF(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.NotLike()
    End Sub

    Public Sub AJAaBHDs7L6oTz9H3(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        OO_00oOO.CurrentTable.Print(True, False)
    End Sub

    Public Sub AOyAZGjvk2EbXhktO(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' SetGrandTotal is separate from the two ToggleGrandTotal handlers.
        Syscmd.Table.SetGrandTotal()
    End Sub

    Public Sub AxlYW3PdVxF1AP9sa(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.Delete()
    End Sub

    Public Sub AnCc9JMD93rUTBVfz(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        ' DirectPrint with True, False. This completes the three DirectPrint argument pairs used
        ' in this module.
        OO_00oOO.CurrentTable.DirectPrint(True, False)
    End Sub

    Public Sub Ad706QhXMOJea18Cs(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Only Open is called here, not Show, and there is no ZMQX check.
        OO_00oOO.Forms("个人模块_修改密码").Open()
    End Sub

    Public Sub AhdLn2IYXewBT79PB(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.ToggleSubtotalMode()
    End Sub

    Public Sub AARl7Cy44hXwxMKmT(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.ToggleMergeMode()
    End Sub

    Public Sub AQVBhGCmCmpP3b1cI(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.ModifyUserCellStyle()
    End Sub

    Public Sub ABbYEvuxtcFDFd5vT(ByVal e As Foxtable.RibbonSplitButtonEventArgs)
        Syscmd.Row.AddNew()
    End Sub

    Public Sub A5R0B5NC0FJ7tECv4(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Open then Show, with no ZMQX check.
        OO_00oOO.Forms("关联邮箱设置").Open()
        OO_00oOO.Forms("关联邮箱设置").Show()
    End Sub

    Public Sub AyWRMEwYlnDQMm2vY(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.OpenWordTemplate()
    End Sub

    Public Sub AKiz2qV3WjPFv7Nkg(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Exit Sub
        ' Shows the current table's tree. A matching handler further down hides it, and both do
        ' nothing without a current table.
        OO_00oOO.CurrentTable.TreeVisible = True
    End Sub

    Public Sub AWXHj5nhrJzUSsVwM(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.Freeze()
    End Sub

    Public Sub AvRajSNzCBMm7ALtg(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.LessThan(True)
    End Sub

    Public Sub Ao8YQRfNArg7K1kVf(ByVal e As Foxtable.RibbonGroupEventArgs)
        ' A ribbon group event handler, not a button. It makes the same ModifyLookAndFeel call as
        ' the button handler above.
        Syscmd.Table.ModifyLookAndFeel()
    End Sub

    Public Sub AryENNeoCRZsdYeOG(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.FilterByQuarter(1)
    End Sub

    Public Sub AMDbwZLzXsggRJSWa(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.Compact(True)
    End Sub

    Public Sub AwLLCRzSyBxhyqH20(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.QuickImport()
    End Sub

    ''' <summary>
    ''' Prepares the filter submenu of the context menu for the selected column's type and the
    ''' current cell value before it opens.
    ''' </summary>
    Public Sub AB4B12OOYeh0IYWTA(ByVal e As Foxtable.ContextCommandMenuEventArgs)
        Dim tbl As Table = OO_00oOO.CurrentTable
        ' With no selected column the menu is left as it was after its previous opening.
        If tbl.ColSel < 0 Then Exit Sub
        ' e.CommandMenu is the submenu being opened, and every item below is looked up in it by
        ' key.
        Dim menu As RibbonMenu.ContextCommandMenu = e.CommandMenu
        Dim col As Col = tbl.Cols(tbl.ColSel)
        ' The casts split the items into plain commands and nested command menus. If an item
        ' changes kind in the menu design, its CType here must change too.
        Dim lessCmd As RibbonMenu.ContextCommand = CType(menu.Items("Less"), RibbonMenu.ContextCommand)
        Dim lessOrEqualCmd As RibbonMenu.ContextCommand = CType(menu.Items("LessOrEqual"), RibbonMenu.ContextCommand)
        Dim moreCmd As RibbonMenu.ContextCommand = CType(menu.Items("More"), RibbonMenu.ContextCommand)
        Dim moreOrEqualCmd As RibbonMenu.ContextCommand = CType(menu.Items("MoreOrEqual"), RibbonMenu.ContextCommand)
        Dim equalCmd As RibbonMenu.ContextCommand = CType(menu.Items("Equal"), RibbonMenu.ContextCommand)
        Dim notEqualCmd As RibbonMenu.ContextCommand = CType(menu.Items("NotEqual"), RibbonMenu.ContextCommand)
        Dim trueCmd As RibbonMenu.ContextCommand = CType(menu.Items("FilterTrue"), RibbonMenu.ContextCommand)
        Dim falseCmd As RibbonMenu.ContextCommand = CType(menu.Items("FilterFalse"), RibbonMenu.ContextCommand)
        Dim samePeriodMenu As RibbonMenu.ContextCommandMenu = CType(menu.Items("SamePeriod"), RibbonMenu.ContextCommandMenu)
        Dim periodMenu As RibbonMenu.ContextCommandMenu = CType(menu.Items("Period"), RibbonMenu.ContextCommandMenu)
        Dim stringMenu As RibbonMenu.ContextCommandMenu = CType(menu.Items("StringFilter"), RibbonMenu.ContextCommandMenu)
        Dim valueMenu As RibbonMenu.ContextCommandMenu = CType(menu.Items("ValueFilter"), RibbonMenu.ContextCommandMenu)
        Dim statusMenu As RibbonMenu.ContextCommandMenu = CType(menu.Items("StatusFilter"), RibbonMenu.ContextCommandMenu)
        Dim sameValuesMenu As RibbonMenu.ContextCommandMenu = CType(menu.Items("SameValues"), RibbonMenu.ContextCommandMenu)
        Dim advancedCmd As RibbonMenu.ContextCommand = CType(menu.Items("AdvancedFilter"), RibbonMenu.ContextCommand)
        Dim nullCmd As RibbonMenu.ContextCommand = CType(menu.Items("Null"), RibbonMenu.ContextCommand)
        Dim notNullCmd As RibbonMenu.ContextCommand = CType(menu.Items("NotNull"), RibbonMenu.ContextCommand)
        ' Boolean columns put the delimiter on the status menu; all other types put it on the
        ' advanced filter command.
        statusMenu.Delimiter = col.IsBoolean()
        advancedCmd.Delimiter = Not col.IsBoolean()
        ' Date is tested before numeric for the label. Other types keep the last label, but the
        ' current-row branch below hides the value menu for them.
        If col.IsDate() Then
            valueMenu.Text = "日期筛选"
        ElseIf col.IsNumeric() Then
            valueMenu.Text = "数值筛选"
        End If
        ' Position below 0 means there is no current row, so every value-based command is hidden.
        ' Only the period menu stays, and only for date columns. The True/False and null commands
        ' keep whatever visibility they had before.
        If tbl.Position < 0 Then
            ' In this branch stringMenu and valueMenu are also left as they were at the previous
            ' opening.
            lessCmd.Visible = False
            lessOrEqualCmd.Visible = False
            moreCmd.Visible = False
            moreOrEqualCmd.Visible = False
            equalCmd.Visible = False
            notEqualCmd.Visible = False
            samePeriodMenu.Visible = False
            periodMenu.Visible = col.IsDate()
        Else
            ' With a current row, the period and same-period menus both follow the date test.
            periodMenu.Visible = col.IsDate()
            samePeriodMenu.Visible = col.IsDate()
            ' The same-period menu gets a delimiter only when the period menu is hidden, which
            ' means a non-date column.
            samePeriodMenu.Delimiter = Not periodMenu.Visible
            ' String filters appear only for text columns and value filters only for date or
            ' numeric ones, so a Boolean column shows neither.
            stringMenu.Visible = col.IsString()
            valueMenu.Visible = col.IsDate() OrElse col.IsNumeric()
            ' Numeric columns get a delimiter on the value menu. Date columns get none unless the
            ' null-cell block below sets it.
            valueMenu.Delimiter = col.IsNumeric()
            ' txt is used only by the text-column label branch below.
            Dim txt As String
            If col.IsDate() Then
                ' Hour and minute periods are offered only when the date column stores more than a
                ' date.
                samePeriodMenu.Items("Hour").Visible = col.DataCol.DateTimeFormat <> DateTimeFormatEnum.Date
                samePeriodMenu.Items("Minute").Visible = col.DataCol.DateTimeFormat <> DateTimeFormatEnum.Date
            End If
            ' Boolean columns swap every comparison, equality and null item for the True/False
            ' pair.
            If col.IsBoolean() Then
                trueCmd.Visible = True
                falseCmd.Visible = True
                equalCmd.Visible = False
                notEqualCmd.Visible = False
                lessCmd.Visible = False
                moreCmd.Visible = False
                lessOrEqualCmd.Visible = False
                moreOrEqualCmd.Visible = False
                sameValuesMenu.Visible = False
                nullCmd.Visible = False
                notNullCmd.Visible = False
            Else
                ' For every other type the True/False pair is hidden, and the equality and null
                ' commands are shown.
                trueCmd.Visible = False
                falseCmd.Visible = False
                equalCmd.Visible = True
                notEqualCmd.Visible = True
                nullCmd.Visible = True
                notNullCmd.Visible = True
                ' Comparisons need a non-null, non-text value; a null current cell or a text
                ' column hides all four.
                If tbl.Current.IsNull(tbl.ColSel) OrElse col.IsString() Then
                    lessCmd.Visible = False
                    moreCmd.Visible = False
                    lessOrEqualCmd.Visible = False
                    moreOrEqualCmd.Visible = False
                Else
                    ' Example: a numeric column whose current cell holds 12 shows all four
                    ' comparison commands.
                    lessCmd.Visible = True
                    moreCmd.Visible = True
                    lessOrEqualCmd.Visible = True
                    moreOrEqualCmd.Visible = True
                End If
            End If
            ' This block runs after the type block on purpose: a null current cell overrides the
            ' equality and same-period items shown above.
            If tbl.Current.IsNull(tbl.ColSel) Then
                equalCmd.Visible = False
                notEqualCmd.Visible = False
                samePeriodMenu.Visible = False
                ' A null cell always gives the value menu a delimiter, whatever the type block
                ' set. Example: a date column with an empty current cell ends up with Delimiter
                ' True.
                valueMenu.Delimiter = True
            ElseIf col.IsString() Then
                txt = tbl.Text
                ' Labels cut long text to 15 characters. Example: a 20-character value shows its
                ' first 15 followed by "...".
                If txt > "" AndAlso txt.Length > 15 Then
                    txt = txt.Substring(0, 15) & "..."
                End If
                ' The doubled quotes in the literal put the text inside quote marks. A cell
                ' showing abc labels the item 等于 "abc".
                equalCmd.Text = "等于 """ & txt & """"
                notEqualCmd.Text = "不等于 """ & txt & """"
            ElseIf col.IsNumeric() Then
                ' The labels use tbl.Text, the displayed text of the current cell, so they follow
                ' the column's display format.
                equalCmd.Text = "等于 " & tbl.Text
                notEqualCmd.Text = "不等于 " & tbl.Text
                ' Numeric labels say 小于 and 大于, while the date branch below says 早于 and 晚于 for the
                ' same four items, matching the ribbon relabeler's wording.
                lessCmd.Text = "小于 " & tbl.Text
                lessOrEqualCmd.Text = "不大于 " & tbl.Text
                moreCmd.Text = "大于 " & tbl.Text
                moreOrEqualCmd.Text = "不小于 " & tbl.Text
            ElseIf col.IsDate() Then
                ' Dates are the last type tested. A Boolean column reaches none of these label
                ' branches, and its comparison items are hidden above.
                equalCmd.Text = "等于 " & tbl.Text
                notEqualCmd.Text = "不等于 " & tbl.Text
                lessCmd.Text = "早于 " & tbl.Text
                moreCmd.Text = "晚于 " & tbl.Text
                lessOrEqualCmd.Text = "不晚于 " & tbl.Text
                moreOrEqualCmd.Text = "不早于 " & tbl.Text
            End If
        End If
    End Sub

    Public Sub Af4rPkFHVoR97nzRw(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.EditTree()
    End Sub

    Public Sub AnlMebYRNgKmM3JY5(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Update(True, False). One more ribbon handler further down passes the same arguments.
        Syscmd.Project.Update(True, False)
    End Sub

    Public Sub AWr6lZAiaCS3NnZ6t(ByVal e As Foxtable.RibbonCheckBoxEventArgs)
        OO_00oOO.RaiseSystemEvent(OO_00oOO.CurrentTable, SystemEventTypeEnum.RibbonControlChanged)
    End Sub

    Public Sub AFTxHXORYs9kmkKSP(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.MoveUp()
    End Sub

    ''' <summary>
    ''' Dock settings appear only for tables with a parent or child relation. Filter needs a current
    ''' row. Load is hidden for relation tables, matching the reload handler that does nothing for
    ''' them.
    ''' </summary>
    Public Sub APYkouZdEqFHrgSX9(ByVal e As Foxtable.ContextMenuEventArgs)
        ' IsChild OrElse IsParent is used here, while the other context-menu opener decides the
        ' same DockSetting item from IsRelation.
        e.ContextMenu.Items("DockSetting").Visible = OO_00oOO.CurrentTable.IsChild OrElse OO_00oOO.CurrentTable.IsParent
        ' Filter is disabled, not hidden, when the table has no current row.
        e.ContextMenu.Items("Filter").Enabled = OO_00oOO.CurrentTable.Current IsNot Nothing
        e.ContextMenu.Items("Load").Visible = Not OO_00oOO.CurrentTable.IsRelation
    End Sub

    Public Sub AkT958rAinftJ08Wq(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Clicks the application menu's Save item, so both paths run the same handler.
        CType(OO_00oOO.ApplicationMenu.LeftItems("Save"), RibbonMenu.Button).PerformClick()
    End Sub

    Public Sub AmoxP6xHnjMQ7XEGE(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Edit.ClearZero()
    End Sub

    Public Sub AQp8YhO6YlLEcsZEt(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.LockStatusFilter(False)
    End Sub

    Public Sub Ajb7xDUEGGbGL5AqQ(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.ViewStructure()
    End Sub

    Public Sub ApFZLmjoqTJAI3kSV(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Unequal(False)
    End Sub

    Public Sub ABiVG3KBcg7hQIIBX(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.OpenCaseStudy()
    End Sub

    Public Sub AcOuyaA8vMksa9jbd(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim temp = "http://www.zjkjt.gov.cn/"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub

    Public Sub AZyZzaVVbpaK36HYY(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        OO_00oOO.CurrentTable.PrintSetting()
    End Sub

    Public Sub Aq5ewMNiZyOjHN2vC(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context Column.Width, the same call as the ribbon handler.
        Syscmd.Column.Width()
    End Sub

    Public Sub AwmSYYgtv3iJFnZ6Z(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.ModifyProperty()
    End Sub

    Public Sub Ah2JaWyRXLVghbR30(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.LockStatusFilter(True)
    End Sub

    Public Sub A8huCftK6X6MlAgmS(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' RebuildGroupTable is bound to two ribbon handlers. BuildGroupTable and NewGroupTable are
        ' separate commands.
        Syscmd.Table.RebuildGroupTable()
    End Sub

    ''' <summary>
    ''' ZM禁止连击 is checked before the permission test; a True result drops the click with no message.
    ''' </summary>
    Public Sub AYrWl4JH7kt2Pahbr(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' CBool of a Nothing result is False, so a function that returns nothing lets the click
        ' through to the permission check.
        If CBool(OO_00oOO.Functions.Execute("ZM禁止连击")) Then Exit Sub
        Dim permission As Boolean
        permission = OO_00oOO.Functions.Execute("ZMQX", "系统_基础档案_组织架构管理_打开")
        If permission = True Then
            OO_00oOO.Forms("组织架构管理新").Open()
            OO_00oOO.Forms("组织架构管理新").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub

    Public Sub AWRv3b3w7BYQTzRTu(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim permission As Boolean
        permission = OO_00oOO.Functions.Execute("ZMQX", "劳资_基础信息_生日祝福_打开")
        If permission = True Then
            OO_00oOO.Forms("生日祝福").Open()
            OO_00oOO.Forms("生日祝福").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub

    Public Sub AWpk1RG9KwaI6q4TG(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.SameYear()
    End Sub

    Public Sub AmJqEHDwPCtOLEzPq(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' CreateBlankAccessFile is called on OO_00oOO directly. Project.ToAccess, further down, is
        ' a separate command.
        OO_00oOO.CreateBlankAccessFile()
    End Sub

    Public Sub A8bQyMnJD7VUaDiTM(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.TableViewManager()
    End Sub

    Public Sub AL5dQ02z0s82FutQy(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' One of the four Unequal(False) bindings in this module.
        Syscmd.Filter.Unequal(False)
    End Sub

    Public Sub AYbZthD2SaaNyYMVE(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Exit Sub
        OO_00oOO.CurrentTable.TreeVisible = False
    End Sub

    Public Sub A5QI0VsWeVUVoiY1X(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context Values filter. Two ribbon handlers make the same call.
        Syscmd.Filter.Values()
    End Sub

    Public Sub Aiyb5S1Ad9BemWvlQ(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim temp = "http://ks.client.example"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub

    ''' <summary>
    ''' Flips the timer pause; the updater keeps the Pause button's pressed state in step with it.
    ''' </summary>
    Public Sub A1PfUHbU2QgHHgmhk(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        ' The flag flips relative to its current value instead of copying e.ToggleButton.Pressed.
        ' If button and flag ever disagree, the flag still flips, and the updater then brings the
        ' button back in step.
        OO_00oOO.MyTimers.Pause = Not OO_00oOO.MyTimers.Pause
    End Sub

    Public Sub AnqdXL1QR7sRnW2c6(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Between()
    End Sub

    Public Sub A4gk28vUXYEMS1AzO(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' HideUnSelectedRows is separate from HideSelectedRows.
        Syscmd.Row.HideUnSelectedRows()
    End Sub

    Public Sub A11Mot9rb4bTVPF2W(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.ToAccess()
    End Sub

    Public Sub AJce7NZ8arNenERxn(ByVal e As Foxtable.ContextCommandEventArgs)
        Dim tbl As Table = OO_00oOO.CurrentTable
        ' Relation tables are left alone; only a stand-alone table reloads its data.
        If Not tbl.IsRelation Then
            ' Only non-relation tables reach this reload. The context-menu opener hides the Load
            ' item for relation tables.
            tbl.DataTable.Load(True, Nothing)
        End If
    End Sub

    Public Sub AUPCLyOFuvPNDG6UW(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.MoveLeft()
    End Sub

    Public Sub AesRslMHRNtH2CTnr(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon Paste. A context handler further down makes the same call.
        Syscmd.Edit.Paste()
    End Sub

    Public Sub A6YG5ehd2njLbx7ic(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim permission As Boolean
        permission = OO_00oOO.Functions.Execute("ZMQX", "销售协调_费用_报销5号单通知发送_打开")
        If permission = True Then
            OO_00oOO.Forms("报销5号单通知发送").Open()
            OO_00oOO.Forms("报销5号单通知发送").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub

    Public Sub AfJ6QniQGkwHNPKVM(ByVal e As Foxtable.RibbonButtonEventArgs)

    End Sub

    Public Sub AxouGIDErNlOXU5Eo(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim temp = "http://oa.client.example"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub

    Public Sub AhqwGbFE7AmvsJrbQ(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        OO_00oOO.CurrentTable.Print(False, True)
    End Sub

    Public Sub AmdWnTvFB3UMlgCBI(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.AddTemporaryTable()
    End Sub

    Public Sub ABm5D9EDyGZljLWwp(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.ShowUnqiueValues()
    End Sub

    Public Sub AUAyiHTvK3TxqaCSo(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.MoveRight()
    End Sub

    Public Sub A8PR0GexGOG9d9yac(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.SwitchUser()
    End Sub

    Public Sub AwZqGQAd9KQByAcrm(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Edit.Paste()
    End Sub

    Public Sub AC9EO6qLBs1iwoY3F(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Sort.Ascending()
    End Sub

    Public Sub AjbxouUp9i5nfCvZs(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' ModifyDataRelation is a table-group command.
        Syscmd.Table.ModifyDataRelation()
    End Sub

    Public Sub Az5lMhCgj57F5Mlk1(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Refrence is used as named.
        Syscmd.Project.Refrence()
    End Sub

    Public Sub AE2D7eT0SVx3K4VC4(ByVal e As Foxtable.RibbonSplitButtonEventArgs)
        ' Clicking the split button's main part runs the AddDataTable item.
        CType(e.SplitButton.Items("AddDataTable"), RibbonMenu.Button).PerformClick()
    End Sub

    Public Sub AFX9z8FffhrJt3B4b(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context Column.ModifyProperty. A ribbon handler and one more context handler make the
        ' same call.
        Syscmd.Column.ModifyProperty()
    End Sub

    ''' <summary>
    ''' ZM禁止连击 is checked before the permission test; a True result drops the click with no message.
    ''' </summary>
    Public Sub A7Ya6tasOXsaElE5J(ByVal e As Foxtable.RibbonButtonEventArgs)
        If CBool(OO_00oOO.Functions.Execute("ZM禁止连击")) Then Exit Sub
        Dim permission As Boolean
        permission = OO_00oOO.Functions.Execute("ZMQX", "系统_权限控制_协作系统开通_打开")
        If permission = True Then
            ' 进入前关闭表格 runs with 协作系统开通_Table2 only after permission passes and before the form
            ' opens.
            OO_00oOO.Functions.Execute("进入前关闭表格", "协作系统开通_Table2")
            OO_00oOO.Forms("协作系统开通").Open()
            OO_00oOO.Forms("协作系统开通").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub

    Public Sub A5SNk8rr9dmI3wtAT(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Another context Row.AddNew binding.
        Syscmd.Row.AddNew()
    End Sub

    Public Sub A9R1PoA95DmOYyDfz(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.UnLock()
    End Sub

    Public Sub AV9olgwVCfmGdeCY0(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim permission As Boolean
        permission = OO_00oOO.Functions.Execute("ZMQX", "财务_出纳_财务打款_打开")
        If permission = True Then
            OO_00oOO.Forms("MK201_财务打款").Open()
            OO_00oOO.Forms("MK201_财务打款").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub

    Public Sub AAS0EtfCgDXbM92dp(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Calls Project.Save directly. Another button reaches saving by clicking the application
        ' menu's Save item.
        Syscmd.Project.Save()
    End Sub

    Public Sub AQhUqDlVwzKZPmRGU(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(8)
    End Sub

    Public Sub AIqp95bwdT5gZh8cE(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Table.Merge is separate from MergeFromText and MergeFromXML.
        Syscmd.Table.Merge()
    End Sub

    Public Sub A7vWwwQu0Q724MCa3(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Quarter 4 from the ribbon.
        Syscmd.Filter.FilterByQuarter(4)
    End Sub

    Public Sub AO18Qax5bFr4B131o(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(11)
    End Sub

    Public Sub AgMPvy8IJdJQxadsc(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.PublishProject()
    End Sub

    Public Sub AoHojFUFMEw5JwlGw(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' BuildGroupTable, separate from NewGroupTable and RebuildGroupTable.
        Syscmd.Table.BuildGroupTable()
    End Sub

    Public Sub AjdkXMEhYqocWihk0(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.LockStatusFilter(True)
    End Sub

    Public Sub ArfyfXcv0eTco7Fzg(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.UnHide()
    End Sub

    Public Sub AxsSwinIa3Zj7DkRc(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Values()
    End Sub

    Public Sub AO8MXWphxIjwbH6DB(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(9)
    End Sub

    Public Sub AhqyUJPULD7ouLsdP(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(10)
    End Sub

    Public Sub AERUmKROBaGIZwlMQ(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Row.AddNew()
    End Sub

    Public Sub Ac2yGWzy3gxUPWUPo(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.UnFilter()
    End Sub

    Public Sub AfRE0ph66T3OC3HIF(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon UnSort, the same call as the context handler above.
        Syscmd.Sort.UnSort()
    End Sub

    Public Sub AQ9DLgEwdPiv27Fig(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Project.Load is separate from Table.Load and Row.Load.
        Syscmd.Project.Load()
    End Sub

    Public Sub ABTjXbTEIMr0peRtj(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.NotMoreThan(True)
    End Sub

    ''' <summary>
    ''' Relabels only the four comparison commands; columns that are neither date nor numeric keep
    ''' their previous labels. ColSel is used without a check.
    ''' </summary>
    Public Sub AKc4LpQfldfww79yV(ByVal e As Foxtable.ContextCommandMenuEventArgs)
        ' This method assumes a current table and a selected column, and it writes only label
        ' text, never visibility.
        Dim tbl As Table = OO_00oOO.CurrentTable
        Dim menu As RibbonMenu.ContextCommandMenu = e.CommandMenu
        Dim col As Col = tbl.Cols(tbl.ColSel)
        Dim lessCmd As RibbonMenu.ContextCommand = CType(menu.Items("Less"), RibbonMenu.ContextCommand)
        Dim lessOrEqualCmd As RibbonMenu.ContextCommand = CType(menu.Items("LessOrEqual"), RibbonMenu.ContextCommand)
        Dim moreCmd As RibbonMenu.ContextCommand = CType(menu.Items("More"), RibbonMenu.ContextCommand)
        Dim moreOrEqualCmd As RibbonMenu.ContextCommand = CType(menu.Items("MoreOrEqual"), RibbonMenu.ContextCommand)
        ' As in the ribbon relabeler, date wins when both type checks hold.
        If col.IsDate() Then
            lessCmd.Text = "早于..."
            moreCmd.Text = "晚于..."
            lessOrEqualCmd.Text = "不晚于..."
            moreOrEqualCmd.Text = "不早于..."
        ElseIf col.IsNumeric() Then
            lessCmd.Text = "小于..."
            moreCmd.Text = "大于..."
            lessOrEqualCmd.Text = "不大于..."
            moreOrEqualCmd.Text = "不小于..."
        End If
    End Sub

    Public Sub AZZIsVOKHnj6AwNvk(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.NewGroupTable()
    End Sub

    Public Sub AAK1sHvWcuo1i5cbG(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.ExportToExcel()
    End Sub

    Public Sub AQI8Ts4TGhjZ7XlOX(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.DesignRibbonMenu()
    End Sub

    Public Sub AzyuvvUKLPyCCgwYi(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Month 7 from the context menu. The ribbon version is further down.
        Syscmd.Filter.FilterByMonth(7)
    End Sub

    Public Sub AntiK1WOIoExoKlmG(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Sort.Descending()
    End Sub

    Public Sub AX3qDXQDrPkvr5Xef(ByVal e As Foxtable.RibbonCheckBoxEventArgs)
        ' Check box on the shared RibbonControlChanged path.
        OO_00oOO.RaiseSystemEvent(OO_00oOO.CurrentTable, SystemEventTypeEnum.RibbonControlChanged)
    End Sub

    Public Sub AlqGqASPe3ejdT83u(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon Row.Clone. Two context handlers make the same call.
        Syscmd.Row.Clone()
    End Sub

    ''' <summary>
    ''' Ribbon counterpart of the context-menu preparer. A named Separator item is shown or hidden
    ''' instead of delimiters, and the no-row branch also hides True/False.
    ''' </summary>
    Public Sub A6aoGuVGLzR5MsR8w(ByVal e As Foxtable.RibbonMenuButtonEventArgs)
        ' Same inputs as the context preparer: the current table, its selected column and the menu
        ' passed in e.
        Dim tbl As Table = OO_00oOO.CurrentTable
        Dim menu As RibbonMenu.MenuButton = e.MenuButton
        ' ColSel is used without a check, so this expects a selected column when the menu opens.
        Dim col As Col = tbl.Cols(tbl.ColSel)
        ' Items are cast to Button, MenuButton and Separator, the ribbon counterparts of the
        ' context commands and command menus.
        Dim lessButton As RibbonMenu.Button = CType(menu.Items("Less"), RibbonMenu.Button)
        Dim lessOrEqualButton As RibbonMenu.Button = CType(menu.Items("LessOrEqual"), RibbonMenu.Button)
        Dim moreButton As RibbonMenu.Button = CType(menu.Items("More"), RibbonMenu.Button)
        Dim moreOrEqualButton As RibbonMenu.Button = CType(menu.Items("MoreOrEqual"), RibbonMenu.Button)
        Dim equalButton As RibbonMenu.Button = CType(menu.Items("Equal"), RibbonMenu.Button)
        Dim notEqualButton As RibbonMenu.Button = CType(menu.Items("NotEqual"), RibbonMenu.Button)
        Dim samePeriodMenu As RibbonMenu.MenuButton = CType(menu.Items("SamePeriod"), RibbonMenu.MenuButton)
        Dim periodMenu As RibbonMenu.MenuButton = CType(menu.Items("Period"), RibbonMenu.MenuButton)
        Dim separator As RibbonMenu.Separator = CType(menu.Items("Separator"), RibbonMenu.Separator)
        Dim stringMenu As RibbonMenu.MenuButton = CType(menu.Items("StringFilter"), RibbonMenu.MenuButton)
        Dim valueMenu As RibbonMenu.MenuButton = CType(menu.Items("ValueFilter"), RibbonMenu.MenuButton)
        Dim trueButton As RibbonMenu.Button = CType(menu.Items("FilterTrue"), RibbonMenu.Button)
        Dim falseButton As RibbonMenu.Button = CType(menu.Items("FilterFalse"), RibbonMenu.Button)
        Dim nullButton As RibbonMenu.Button = CType(menu.Items("Null"), RibbonMenu.Button)
        Dim notNullButton As RibbonMenu.Button = CType(menu.Items("NotNull"), RibbonMenu.Button)
        ' Date is tested before numeric for the value menu label. Other types keep the last label.
        If col.IsDate() Then
            valueMenu.Text = "日期筛选"
        ElseIf col.IsNumeric() Then
            valueMenu.Text = "数值筛选"
        End If
        ' With no current row, stringMenu, valueMenu and the null buttons keep their previous
        ' visibility. Only the period menu is set, from the date test.
        If tbl.Position < 0 Then
            trueButton.Visible = False
            falseButton.Visible = False
            lessButton.Visible = False
            lessOrEqualButton.Visible = False
            moreButton.Visible = False
            moreOrEqualButton.Visible = False
            equalButton.Visible = False
            notEqualButton.Visible = False
            samePeriodMenu.Visible = False
            separator.Visible = False
            periodMenu.Visible = col.IsDate()
        Else
            periodMenu.Visible = col.IsDate()
            ' The period and same-period menus follow the date test exactly as in the context
            ' preparer.
            samePeriodMenu.Visible = col.IsDate()
            ' Or evaluates all three type checks; the result is the same as with OrElse.
            separator.Visible = col.IsDate() Or col.IsString() Or col.IsNumeric()
            stringMenu.Visible = col.IsString()
            valueMenu.Visible = col.IsDate() Or col.IsNumeric()
            Dim txt As String
            If col.IsDate() Then
                samePeriodMenu.Items("Hour").Visible = col.DataCol.DateTimeFormat <> DateTimeFormatEnum.Date
                samePeriodMenu.Items("Minute").Visible = col.DataCol.DateTimeFormat <> DateTimeFormatEnum.Date
            End If
            ' Unlike the context preparer, this branch does not touch a SameValues item.
            If col.IsBoolean() Then
                trueButton.Visible = True
                falseButton.Visible = True
                equalButton.Visible = False
                notEqualButton.Visible = False
                lessButton.Visible = False
                moreButton.Visible = False
                lessOrEqualButton.Visible = False
                moreOrEqualButton.Visible = False
                nullButton.Visible = False
                notNullButton.Visible = False
            Else
                trueButton.Visible = False
                falseButton.Visible = False
                equalButton.Visible = True
                notEqualButton.Visible = True
                nullButton.Visible = True
                notNullButton.Visible = True
                ' Example: a date column whose current cell is empty hides all four comparisons.
                ' With a value present, all four show.
                If tbl.Current.IsNull(tbl.ColSel) OrElse col.IsString() Then
                    lessButton.Visible = False
                    moreButton.Visible = False
                    lessOrEqualButton.Visible = False
                    moreOrEqualButton.Visible = False
                Else
                    lessButton.Visible = True
                    moreButton.Visible = True
                    lessOrEqualButton.Visible = True
                    moreOrEqualButton.Visible = True
                End If
            End If
            ' A null current cell overrides the equality and same-period items set by the type
            ' block above.
            If tbl.Current.IsNull(tbl.ColSel) Then
                equalButton.Visible = False
                notEqualButton.Visible = False
                ' This is the same item samePeriodMenu holds, reached through the menu again.
                menu.Items("SamePeriod").Visible = False
            ElseIf col.IsString() Then
                ' Example: a 16-character value becomes its first 15 characters plus ...; 15
                ' characters or fewer are shown unchanged.
                txt = tbl.Text
                If txt > "" AndAlso txt.Length > 15 Then
                    txt = txt.Substring(0, 15) & "..."
                End If
                equalButton.Text = "等于 """ & txt & """"
                notEqualButton.Text = "不等于 """ & txt & """"
            ElseIf col.IsNumeric() Then
                ' The wording repeats the context preparer's, so both menus label the same cell
                ' the same way.
                equalButton.Text = "等于 " & tbl.Text
                notEqualButton.Text = "不等于 " & tbl.Text
                lessButton.Text = "小于 " & tbl.Text
                lessOrEqualButton.Text = "不大于 " & tbl.Text
                moreButton.Text = "大于 " & tbl.Text
                moreOrEqualButton.Text = "不小于 " & tbl.Text
            ElseIf col.IsDate() Then
                equalButton.Text = "等于 " & tbl.Text
                notEqualButton.Text = "不等于 " & tbl.Text
                lessButton.Text = "早于 " & tbl.Text
                moreButton.Text = "晚于 " & tbl.Text
                lessOrEqualButton.Text = "不晚于 " & tbl.Text
                moreOrEqualButton.Text = "不早于 " & tbl.Text
            End If
        End If
    End Sub

    Public Sub AXHqklwOBbTGlJ25r(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context ShowSameValues. A ribbon handler further down makes the same call.
        ' ShowRedundantValues is bound the same way.
        Syscmd.Filter.ShowSameValues()
    End Sub

    Public Sub AtWeriOve2CHFiW83(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.Insert()
    End Sub

    Public Sub Az7S8DBM50lsVtih7(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' UnFilter is bound to two ribbon handlers and two context handlers.
        Syscmd.Filter.UnFilter()
    End Sub

    Public Sub ALtUV83XRrGXraqzx(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.Refresh()
    End Sub

    Public Sub AnCXdKNGclgaHQvQ3(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Month 1 from the context menu. The ribbon version is near the top.
        Syscmd.Filter.FilterByMonth(1)
    End Sub

    Public Sub AfBhIuGyHWrrnR9B4(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Edit.Find is separate from Edit.Replace, which is bound further down.
        Syscmd.Edit.Find()
    End Sub

    Public Sub ALNJ7Gd0otjAuvpwD(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.MoveDown()
    End Sub

    Public Sub AWW9dHrmx8J9Vx30K(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(7)
    End Sub

    Public Sub AtLTnZ4jTowSO0zQ1(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.AddExpressionColumn()
    End Sub

    Public Sub AWtXH2XHvgw6OemzV(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' MergeFromXML, separate from MergeFromText and Merge.
        Syscmd.Table.MergeFromXML()
    End Sub

    Public Sub A0ulVZRpIM5570711(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The ribbon NotMoreThan(True) binding.
        Syscmd.Filter.NotMoreThan(True)
    End Sub

    Public Sub ApPHFdX5oxkFSsgcw(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.NotBetween()
    End Sub

    Public Sub AHhyeL70MKFZS1vP7(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.Variable()
    End Sub

    ''' <summary>
    ''' Permission is checked first, then the connection is tried. On a failed connection nothing is
    ''' registered and the form stays closed.
    ''' </summary>
    Public Sub Afy1Fam8amkHzKF4w(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim connectionString As String
        Dim permission As Boolean
        permission = OO_00oOO.Functions.Execute("ZMQX", "招聘_网招_官网招聘模块_打开")
        If permission = True Then
            ' The password of the hrtest_write login is given by the machine's environment, not by this code.
            connectionString = "Provider=SQLOLEDB.1;Password=" & Environment.GetEnvironmentVariable("HRTEST_WRITE_PASSWORD") & ";Persist Security Info=True;User ID=hrtest_write;Initial Catalog=hrtest;Data Source=203.0.113.10"
            ' The outcome is taken only from TryConnect's Boolean result. The failure message
            ' below does not include errorMessage.
            Dim errorMessage As String = ""
            If Not OO_00oOO.Connections.TryConnect(connectionString, errorMessage) Then
                MessageBox.Show("官网数据源通讯失败!")
            Else
                ' The name is registered once per session. While 官网数据源 exists, a changed
                ' connection string is not applied to it.
                If Not OO_00oOO.Connections.Contains("官网数据源") Then
                    OO_00oOO.Connections.Add("官网数据源", connectionString)
                End If
                ' The form opens after the source name is registered, so 官网数据源 is in Connections
                ' by the time Open runs.
                OO_00oOO.Forms("官网招聘模块").Open()
                OO_00oOO.Forms("官网招聘模块").Show()
            End If
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub

    Public Sub A85fnEhJrtbPOqD9c(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.NotStartsWith()
    End Sub

    Public Sub AaIpHGAosnOhMruZg(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Column.ExpToData is separate from Column.DataToExp, which is bound above.
        Syscmd.Column.ExpToData()
    End Sub

    Public Sub AaIqh9DqvepPAxL5b(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.ModiProjectInfo()
    End Sub

    Public Sub A0IJElQoes9XAm1UZ(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.RebuildCrossTable()
    End Sub

    Public Sub AQsbpD0s4c8mVLbJe(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Table.ModifyProperty, separate from the project and column versions.
        Syscmd.Table.ModifyProperty()
    End Sub

    Public Sub AT6wqaP1Vt7U1Xvsy(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.NotLessThan(True)
    End Sub

    Public Sub AYFSSRW75eaJzI4oc(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The second Update(True, False) binding.
        Syscmd.Project.Update(True, False)
    End Sub

    Public Sub ABuzaNV8QAqeJ6qn4(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.Open()
    End Sub

    Public Sub AXeqEwNHVA2nOW4tS(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.UnFilter()
    End Sub

    Public Sub AgccAoItotB3wVpGl(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.InsertDataColumn()
    End Sub

    Public Sub AoEXj4N6A3PWQHKdv(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim permission As Boolean
        permission = OO_00oOO.Functions.Execute("ZMQX", "劳资_考勤_年假管理_打开")
        If permission = True Then
            OO_00oOO.Forms("年假管理").Open()
            OO_00oOO.Forms("年假管理").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub

    Public Sub AzNU422tA1KAOYYhw(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.NotLike()
    End Sub

    Public Sub AxDLtik0wAU1BPSkd(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon Advanced filter, the same call as the context handler.
        Syscmd.Filter.Advanced()
    End Sub

    Public Sub ACtlPA1Ex378LTmyV(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' ExportToText is separate from ExportToXML.
        Syscmd.Table.ExportToText()
    End Sub

    Public Sub AwMEmMjgAUcI7HY8F(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.NotNull()
    End Sub

    Public Sub Ao5DZqjqmQqUK9lBU(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.Unequal(False)
    End Sub

    ''' <summary>
    ''' Keeps ribbon and quick-access controls in step with the current table. When flagged, it also
    ''' writes selection aggregates to the status bar. The Static locals cache control lookups
    ''' across calls: each is resolved once and never looked up again, so recreating or renaming
    ''' those items later leaves the old references in use.
    ''' </summary>
    Public Sub AugGTbz9qun1F5hl9()
        ' Static locals keep their values between calls. They start as Nothing, and the Is Nothing
        ' tests below use that to look each control up on the first call only.
        Static filterMenu As RibbonMenu.MenuButton
        Static listModeButton As RibbonMenu.ToggleButton
        Static pauseButton As RibbonMenu.ToggleButton
        Static undoButton As RibbonMenu.Button
        Static toggleButton As RibbonMenu.ToggleButton
        Static redoButton As RibbonMenu.Button
        ' Nothing is synced without a current table, and the aggregate step is skipped too.
        If OO_00oOO.CurrentTable Is Nothing Then Exit Sub
        If listModeButton Is Nothing Then
            ' Lookups go through tab, group and item keys. After the first lookup, every later
            ' call uses the cached reference.
            listModeButton = CType(OO_00oOO.RibbonTabs("Common").Groups("Edit").Items("ListMode"), RibbonMenu.ToggleButton)
        End If
        ' Each control is written only when its state differs, so repeated calls do not reset
        ' properties that are already correct.
        If listModeButton.Pressed <> OO_00oOO.CurrentTable.ListMode Then
            ' Example: after the list-mode handler sets ListMode to True, the next call finds
            ' Pressed False and presses the button.
            listModeButton.Pressed = OO_00oOO.CurrentTable.ListMode
        End If
        If toggleButton Is Nothing Then
            toggleButton = CType(OO_00oOO.RibbonTabs("Common").Groups("SortAndFilter").Items("Toggle"), RibbonMenu.ToggleButton)
        End If
        ' The toggle counts as active in three cases: a non-empty filter that is applied, a
        ' non-empty sort that is applied, or a back-end filter mode on a non-relation table.
        ' IsRelation is tested first, so DataTable is read only for non-relation tables.
        If (OO_00oOO.CurrentTable.Filter > "" AndAlso OO_00oOO.CurrentTable.ApplyFilter) OrElse (OO_00oOO.CurrentTable.Sort > "" AndAlso OO_00oOO.CurrentTable.ApplySort) OrElse (Not OO_00oOO.CurrentTable.IsRelation AndAlso OO_00oOO.CurrentTable.DataTable.InBackEndFilterMode) Then
            ' Example: a filter text with ApplyFilter False, an empty Sort and a relation table
            ' make all three tests False, so the button is released.
            If Not toggleButton.Pressed Then
                toggleButton.Pressed = True
            End If
        Else
            If toggleButton.Pressed Then
                toggleButton.Pressed = False
            End If
        End If
        If filterMenu Is Nothing Then
            filterMenu = CType(OO_00oOO.RibbonTabs("Common").Groups("SortAndFilter").Items("Filter"), RibbonMenu.MenuButton)
        End If
        ' The filter menu needs both a current row and a selected column; Position or ColSel below
        ' 0 disables it.
        If OO_00oOO.CurrentTable.Position < 0 OrElse OO_00oOO.CurrentTable.ColSel < 0 Then
            If filterMenu.Enabled Then
                filterMenu.Enabled = False
            End If
        ElseIf Not filterMenu.Enabled Then
            filterMenu.Enabled = True
        End If
        If pauseButton Is Nothing Then
            pauseButton = CType(OO_00oOO.RibbonTabs("Project").Groups("Timers").Items("Pause"), RibbonMenu.ToggleButton)
        End If
        ' The Pause button mirrors MyTimers.Pause, which the pause toggle handler flips.
        If OO_00oOO.MyTimers.Pause Then
            If Not pauseButton.Pressed Then
                pauseButton.Pressed = True
            End If
        ElseIf pauseButton.Pressed Then
            pauseButton.Pressed = False
        End If
        ' Undo and redo are cached together, keyed on undoButton alone; both must exist in the QAT
        ' before the first call.
        If undoButton Is Nothing Then
            undoButton = CType(OO_00oOO.QAT.Items("Undo"), RibbonMenu.Button)
            redoButton = CType(OO_00oOO.QAT.Items("Redo"), RibbonMenu.Button)
        End If
        ' Undo and Redo follow CanUndo and CanRedo independently. Example: CanUndo False with
        ' CanRedo True leaves Undo disabled and Redo enabled.
        If OO_00oOO.CurrentTable.CanUndo Then
            If Not undoButton.Enabled Then
                undoButton.Enabled = True
            End If
        ElseIf undoButton.Enabled Then
            undoButton.Enabled = False
        End If
        If OO_00oOO.CurrentTable.CanRedo Then
            If Not redoButton.Enabled Then
                redoButton.Enabled = True
            End If
        ElseIf redoButton.Enabled Then
            redoButton.Enabled = False
        End If
        ' tbl is taken only after the current-table check at the top, so it is never Nothing in
        ' the aggregate block.
        Dim tbl As Table = OO_00oOO.CurrentTable
        ' SysUpdateAggregate is raised by the selection handler only for a multi-cell, all-numeric
        ' range. It is cleared below before any work, so the aggregates are computed once per
        ' selection change.
        If CBool(OO_00oOO.Vars("SysUpdateAggregate")) Then
            ' While a mouse button or modifier key is held, the selection may still be growing.
            ' The flag is left set so a later call does the computation once the input is
            ' released.
            If System.Windows.Forms.Control.MouseButtons <> MouseButtons.None OrElse System.Windows.Forms.Control.ModifierKeys <> Keys.None Then Exit Sub
            ' message collects the chosen statistics in a fixed order: Count, Sum, Average, Max
            ' and Min, then Std, StdPop, Var and VarPop.
            Dim message As String = ""
            OO_00oOO.Vars("SysUpdateAggregate") = False
            ' The Aggregate group on the Other tab holds the on/off toggle, the check boxes for
            ' the five basic statistics and the Other menu for the rest.
            Dim grp As RibbonMenu.Group = OO_00oOO.RibbonTabs("Other").Groups("Aggregate")
            Dim aggregateButton As RibbonMenu.ToggleButton = CType(grp.Items("Aggregate"), RibbonMenu.ToggleButton)
            ' The flag is already cleared, so with the Aggregate toggle off nothing is computed
            ' until the selection changes again.
            If Not aggregateButton.Pressed Then Exit Sub
            aggregateButton = Nothing
            If CType(grp.Items("Count"), RibbonMenu.CheckBox).Checked Then
                ' Each checked statistic is appended with a trailing space, computed over the
                ' rectangle TopRow..BottomRow by LeftCol..RightCol. Example: Count and Sum checked
                ' over cells 2, 3 and 5 gives "计数:3 累计:10 ".
                message = message & "计数:" & tbl.Aggregate(AggregateEnum.Count, tbl.TopRow, tbl.LeftCol, tbl.BottomRow, tbl.RightCol) & " "
            End If
            If CType(grp.Items("Sum"), RibbonMenu.CheckBox).Checked Then
                ' Example: with Sum and Max checked over cells 2, 3 and 5, the message is 累计:10
                ' 最大:5 with a trailing space.
                message = message & "累计:" & tbl.Aggregate(AggregateEnum.Sum, tbl.TopRow, tbl.LeftCol, tbl.BottomRow, tbl.RightCol) & " "
            End If
            If CType(grp.Items("Average"), RibbonMenu.CheckBox).Checked Then
                message = message & "平均:" & tbl.Aggregate(AggregateEnum.Average, tbl.TopRow, tbl.LeftCol, tbl.BottomRow, tbl.RightCol) & " "
            End If
            If CType(grp.Items("Max"), RibbonMenu.CheckBox).Checked Then
                message = message & "最大:" & tbl.Aggregate(AggregateEnum.Max, tbl.TopRow, tbl.LeftCol, tbl.BottomRow, tbl.RightCol) & " "
            End If
            If CType(grp.Items("Min"), RibbonMenu.CheckBox).Checked Then
                message = message & "最小:" & tbl.Aggregate(AggregateEnum.Min, tbl.TopRow, tbl.LeftCol, tbl.BottomRow, tbl.RightCol) & " "
            End If
            Dim otherMenu As RibbonMenu.MenuButton = CType(grp.Items("Other"), RibbonMenu.MenuButton)
            ' The further statistics come from toggle buttons inside the Other menu, not from
            ' check boxes, so their state is read through Pressed.
            If CType(otherMenu.Items("Std"), RibbonMenu.ToggleButton).Pressed Then
                message = message & "标准差:" & tbl.Aggregate(AggregateEnum.Std, tbl.TopRow, tbl.LeftCol, tbl.BottomRow, tbl.RightCol) & " "
            End If
            If CType(otherMenu.Items("StdPop"), RibbonMenu.ToggleButton).Pressed Then
                message = message & "总体标准差:" & tbl.Aggregate(AggregateEnum.StdPop, tbl.TopRow, tbl.LeftCol, tbl.BottomRow, tbl.RightCol) & " "
            End If
            If CType(otherMenu.Items("Var"), RibbonMenu.ToggleButton).Pressed Then
                message = message & "方差:" & tbl.Aggregate(AggregateEnum.Var, tbl.TopRow, tbl.LeftCol, tbl.BottomRow, tbl.RightCol) & " "
            End If
            If CType(otherMenu.Items("VarPop"), RibbonMenu.ToggleButton).Pressed Then
                message = message & "总体方差:" & tbl.Aggregate(AggregateEnum.VarPop, tbl.TopRow, tbl.LeftCol, tbl.BottomRow, tbl.RightCol) & " "
            End If
            otherMenu = Nothing
            grp = Nothing
            ' When no statistic is chosen, the message stays empty and the status text is cleared.
            RibbonMenu.StatusBar.Message3 = message
        End If
    End Sub

    ''' <summary>
    ''' This only raises SysUpdatePrintInfo; no print work happens here.
    ''' </summary>
    Public Sub A0R8veOoqKtsESHTW()
        OO_00oOO.Vars("SysUpdatePrintInfo") = True
    End Sub

    ''' <summary>
    ''' Runs on a selection change. It only decides whether aggregates are due and leaves the
    ''' computation to the updater through SysUpdateAggregate.
    ''' </summary>
    Public Sub AbeaMMRNWWwcstH9j(ByVal e As Foxtable.TableEventArgs)
        ' Text and flag are reset first, so every early exit below leaves no stale aggregate on
        ' the status bar.
        RibbonMenu.StatusBar.Message3 = ""
        OO_00oOO.Vars("SysUpdateAggregate") = False
        ' Events from tables other than the current one are ignored.
        If e.Table IsNot OO_00oOO.CurrentTable OrElse OO_00oOO.CurrentTable Is Nothing Then Exit Sub
        ' tbl is the current table, which the test above has shown to be the table that raised the
        ' event.
        Dim tbl As Table = OO_00oOO.CurrentTable
        ' A single-cell selection never triggers aggregates.
        If tbl.TopRow = tbl.BottomRow AndAlso tbl.LeftCol = tbl.RightCol Then Exit Sub
        ' The loop visits every column from LeftCol to RightCol inclusive. Only column types are
        ' checked; rows and cell values are not inspected.
        For colIndex As Integer = tbl.LeftCol To tbl.RightCol
            ' Column indexes below 0 are skipped; column 0 is checked like any other column.
            If colIndex < 0 Then Continue For
            ' One non-numeric column anywhere in the range cancels aggregation. Example: selecting
            ' columns 2 to 4 where column 3 is text leaves the flag False.
            If Not tbl.Cols(colIndex).IsNumeric() Then Exit Sub
        Next
        ' Reached only when every column in range is numeric. Example: columns 2 to 4, all
        ' numeric, over rows 1 to 3 set the flag, and the updater's next run computes the
        ' aggregates.
        OO_00oOO.Vars("SysUpdateAggregate") = True
    End Sub

    ''' <summary>
    ''' Fits the ribbon to the working-area width and screen DPI, then fills the Range context menu.
    ''' The checks are cumulative: at 120 DPI and width 1024, the 1024, 1152, sub-1280 and 1366
    ''' blocks all apply.
    ''' </summary>
    Public Sub AfemUMx750o4huKkE()
        ' The ribbon changes here only hide items, shorten text or turn on AutoHideText and
        ' arrows. Nothing is shown again, so a later call with a wider screen does not undo them.
        Dim cellMenu, rangeMenu As RibbonMenu.ContextMenu
        ' Above 1024, drop arrows are shown on both Other items. At 1024 or less, the Statistic
        ' button gets a shorter label instead.
        If SysInfo.WorkingAreaWidth > 1024 Then
            ' Example: a working area of 1280 at 96 DPI turns on both arrows, skips the DPI blocks
            ' and reaches only the exact-1280 block below.
            OO_00oOO.RibbonTabs("Common").Groups("Data").Items("Other").ArrowVisible = True
            OO_00oOO.RibbonTabs("Common").Groups("Edit").Items("Other").ArrowVisible = True
        Else
            ' At 1024 or less the Statistic label is shortened instead, and the arrows keep their
            ' designed state.
            OO_00oOO.RibbonTabs("Common").Groups("Statisic").Items("Statistic").Text = "数据 统计"
        End If
        ' The DPI blocks match exactly 120; any other DPI skips them.
        If SysInfo.ScreenDpiX = 120 Then
            ' At 120 DPI and 1024 or less, both this block and the 1152 block below apply.
            If SysInfo.WorkingAreaWidth <= 1024 Then
                Dim grp As RibbonMenu.Group = OO_00oOO.RibbonTabs("Common").Groups("Statisic")
                grp.Items("ToExcel").AutoHideText = True
                grp.Items("Chart").AutoHideText = True
                grp.Items("Report").AutoHideText = True
                grp = Nothing
                ' The Timers group is hidden whole. The updater still finds its Pause item by key.
                OO_00oOO.RibbonTabs("Project").Groups("Timers").Visible = False
                OO_00oOO.RibbonTabs("Table").Groups("Table").Items("分割条11").Visible = False
                OO_00oOO.RibbonTabs("Table").Groups("Table").Items("MoveLeft").Visible = False
                OO_00oOO.RibbonTabs("Table").Groups("Table").Items("MoveRight").Visible = False
                OO_00oOO.RibbonTabs("Print").Groups("Print").Items("QuickPrint").Visible = False
                OO_00oOO.RibbonTabs("Print").Groups("Print").Items("Separator").Visible = False
                OO_00oOO.RibbonTabs("Print").Groups("DirectPrint").Items("QuickPrint").Visible = False
            End If
            ' Example: 1152 at 120 DPI hides the Watcher group and the two Excel items but nothing
            ' from the 1024 block.
            If SysInfo.WorkingAreaWidth <= 1152 Then
                OO_00oOO.RibbonTabs("Project").Groups("Watcher").Visible = False
                OO_00oOO.RibbonTabs("Print").Groups("Excel").Items("Event").Visible = False
                OO_00oOO.RibbonTabs("Print").Groups("Excel").Items("分割条10").Visible = False
            End If
        End If
        ' Below 1280 the whole QuickStatistic group is hidden. At exactly 1280 only its merge
        ' toggle is hidden, and the whole group too at 120 DPI.
        If SysInfo.WorkingAreaWidth < 1280 Then
            ' Example: a 1200-wide working area hides the whole group at any DPI.
            OO_00oOO.RibbonTabs("Common").Groups("QuickStatistic").Visible = False
        End If
        If SysInfo.WorkingAreaWidth = 1280 Then
            ' The indexer chain reaches the same item as Groups(...).Items(...).
            OO_00oOO.RibbonTabs("Common")("QuickStatistic")("ToggleMergeMode").Visible = False
            If SysInfo.ScreenDpiX = 120 Then
                OO_00oOO.RibbonTabs("Common").Groups("QuickStatistic").Visible = False
            End If
        End If
        ' At 120 DPI up to 1366, the merge toggle is hidden even where its group stays visible.
        If SysInfo.WorkingAreaWidth <= 1366 AndAlso SysInfo.ScreenDpiX = 120 Then
            ' Example: 1366 at 120 DPI hides only the merge toggle here. 1440 at 120 DPI hides
            ' nothing from this group.
            OO_00oOO.RibbonTabs("Common").Groups("QuickStatistic").Items("ToggleMergeMode").Visible = False
        End If
        cellMenu = OO_00oOO.ContextMenus.Items("Cell")
        ' rangeMenu is kept in a variable because its item count is tested and items are added to
        ' it below.
        rangeMenu = OO_00oOO.ContextMenus.Items("Range")
        ' The Range menu is filled only while empty, so a second call does not add the commands
        ' twice. The Cell menu must already hold all eight named items, and they are added in menu
        ' order.
        If rangeMenu.Items.Count = 0 Then
            ' Each item added is the Cell menu's own ContextCommand, found by key and cast, so the
            ' Cell menu must hold all eight before this runs.
            rangeMenu.Items.Add(CType(OO_00oOO.ContextMenus.Items("Cell").Items("Cut"), RibbonMenu.ContextCommand), False)
            rangeMenu.Items.Add(CType(OO_00oOO.ContextMenus.Items("Cell").Items("Copy"), RibbonMenu.ContextCommand))
            rangeMenu.Items.Add(CType(OO_00oOO.ContextMenus.Items("Cell").Items("Paste"), RibbonMenu.ContextCommand))
            rangeMenu.Items.Add(CType(OO_00oOO.ContextMenus.Items("Cell").Items("RowMenu"), RibbonMenu.ContextCommand))
            rangeMenu.Items.Add(CType(OO_00oOO.ContextMenus.Items("Cell").Items("ColMenu"), RibbonMenu.ContextCommand))
            rangeMenu.Items.Add(CType(OO_00oOO.ContextMenus.Items("Cell").Items("Ascending"), RibbonMenu.ContextCommand))
            rangeMenu.Items.Add(CType(OO_00oOO.ContextMenus.Items("Cell").Items("Descending"), RibbonMenu.ContextCommand))
            rangeMenu.Items.Add(CType(OO_00oOO.ContextMenus.Items("Cell").Items("UnSort"), RibbonMenu.ContextCommand))
        End If
    End Sub

    Public Sub AYFduLuEUz2rTDVg0(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The second RebuildCrossTable binding.
        Syscmd.Table.RebuildCrossTable()
    End Sub

    Public Sub AQrl1crF1KUcG3QG3(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Edit.Redo is bound to two ribbon handlers. Edit.Undo has one.
        Syscmd.Edit.Redo()
    End Sub

    Public Sub AwQvBleT7duf1WRIB(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        ' Toggle on the shared RibbonControlChanged path.
        OO_00oOO.RaiseSystemEvent(OO_00oOO.CurrentTable, SystemEventTypeEnum.RibbonControlChanged)
    End Sub

    Public Sub A37Mv6UsZYa36XNIy(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.AddNew()
    End Sub

    Public Sub ADgYFxmjJv74rTYeN(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context InsertExpressionColumn, the same call as the ribbon handler.
        Syscmd.Column.InsertExpressionColumn()
    End Sub

    Public Sub A55qMK83p1juDOHAb(ByVal e As Foxtable.RibbonButtonEventArgs)

    End Sub

    Public Sub AKEPiJ6Xjp4kxXwm8(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Ribbon Row.Insert, the same call as the two context handlers.
        Syscmd.Row.Insert()
    End Sub

    Public Sub Ag7WUy5LScPHZAEYe(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        ' Toggle on the shared RibbonControlChanged path.
        OO_00oOO.RaiseSystemEvent(OO_00oOO.CurrentTable, SystemEventTypeEnum.RibbonControlChanged)
    End Sub

    ''' <summary>
    ''' Acts only when the toggle and the table disagree. NeedSaveSetting is set only on a real
    ''' change, before ListMode switches.
    ''' </summary>
    Public Sub AQ6otLBO0d58eubFb(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        ' Example: ListMode False with Pressed True marks the setting for saving and then switches
        ' ListMode on. With both True, nothing changes.
        If OO_00oOO.CurrentTable IsNot Nothing AndAlso OO_00oOO.CurrentTable.ListMode <> e.ToggleButton.Pressed Then
            OO_00oOO.CurrentTable.NeedSaveSetting = True
            OO_00oOO.CurrentTable.ListMode = e.ToggleButton.Pressed
        End If
    End Sub

    Public Sub Arhj7XyF21VYsnWw9(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' SetMergeMode is separate from the two ToggleMergeMode handlers.
        Syscmd.Table.SetMergeMode()
    End Sub

    Public Sub AmKRAUO1gLjpqpjRC(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.LessThan(False)
    End Sub

    Public Sub AVWH355useZOLbZZU(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' A second ribbon Values binding.
        Syscmd.Filter.Values()
    End Sub

    Public Sub AK5teJjOxKbq9AUQy(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' ImportFromText, one of the separate import commands.
        Syscmd.Project.ImportFromText()
    End Sub

    Public Sub ARYoF6ReGuSIseMae(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.ModifyProperty()
    End Sub

    Public Sub ARsUZC4rDXmnD1ALU(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Same body as the earlier RaiseDataColChanged handler, bound to another button.
        If OO_00oOO.CurrentTable Is Nothing OrElse OO_00oOO.CurrentTable.ColSel < 0 Then Exit Sub
        Dim col As DataCol = OO_00oOO.CurrentTable.Cols(OO_00oOO.CurrentTable.ColSel).DataCol
        col.RaiseDataColChanged()
    End Sub

    Public Sub ARCKinwtZY9ikF52R(ByVal e As Foxtable.ContextCommandEventArgs)
        ' A second context DockSetting binding. Its visibility comes from the context-menu
        ' openers.
        Syscmd.Table.DockSetting()
    End Sub

    Public Sub AYUL4IAoXPnZqpXLM(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Equal(False)
    End Sub

    Public Sub Ab1EUe9DTman82el1(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.SameWeek()
    End Sub

    Public Sub AYUYYjUgvt9Oyujf8(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.VBCode()
    End Sub

    Public Sub ASACF4yO4l7Ciovej(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' SetDeviceWatcher is separate from SetFileWatcher.
        Syscmd.Project.SetDeviceWatcher()
    End Sub

    Public Sub A0ajXhahfLo0IrlwR(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Edit.Symbol()
    End Sub

    Public Sub A4hLCJvHfYtLlc4D3(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.ShowRedundantValues()
    End Sub

    Public Sub AwMfzPstSQ0EJdZla(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The same help-window call as the handler near the top that carries the 打开帮助窗口 note.
        OO_00oOO.ShowHelpWindow()
    End Sub

    Public Sub AUCTLVf1Vwoa1BcpD(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.FormDesigner()
    End Sub

    Public Sub Ak5UrJnGEaekqRyB9(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.RebuildGroupTable()
    End Sub

    ''' <summary>
    ''' Every table is refreshed so the new marking setting shows at once across all open tables.
    ''' </summary>
    Public Sub A8r3u7cuz2BVT3Ab6(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        ' The flag is set before the loop, so each Refresh already sees the new value.
        OO_00oOO.MarkModifedCell = e.ToggleButton.Pressed
        ' Every table in Tables is refreshed, not only CurrentTable. Example: with three tables
        ' open, three Refresh calls run.
        For Each tbl As Table In OO_00oOO.Tables
            tbl.Refresh()
        Next
    End Sub

    Public Sub Aw0TLRPo5kfExZYvE(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.Refresh()
    End Sub

    Public Sub Asr2YRKCXaN5cx6Xf(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Edit.Replace()
    End Sub

    Public Sub Aj8DVz49USxLIRswJ(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(5)
    End Sub

    Public Sub AUqNKBg3XuwnDaPbR(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim temp = "http://wx.qq.com"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub

    Public Sub AkeeWYH3r8fo9NGb3(ByVal e As Foxtable.RibbonToggleButtonEventArgs)
        ' Toggle on the shared RibbonControlChanged path.
        OO_00oOO.RaiseSystemEvent(OO_00oOO.CurrentTable, SystemEventTypeEnum.RibbonControlChanged)
    End Sub

    Public Sub AhEbcLHMb0RjZ2RRh(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Month 2 from the context menu.
        Syscmd.Filter.FilterByMonth(2)
    End Sub

    Public Sub AHWusfjgfDc8C5RU0(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.BarCode()
    End Sub

    Public Sub AiNJjwoajRnI3IEtq(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Column.UnFreeze()
    End Sub

    Public Sub AnZ3HjyPpsQRkcYT8(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Row.Height()
    End Sub

    Public Sub AqL6R69BARn1I50BY(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' OpenExcelTemplate is separate from NewExcelTemplate. The Word pair is bound the same
        ' way.
        Syscmd.Project.OpenExcelTemplate()
    End Sub

    Public Sub ASlOUVzKe87Rabucd(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(4)
    End Sub

    Public Sub Aw3TeVOPx9wmMCVrE(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.ShowSameValues()
    End Sub

    Public Sub AkeduR7pcrZj0GZKe(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.NotMoreThan(False)
    End Sub

    ''' <summary>
    ''' Flips editing for the whole data table, not a single column.
    ''' </summary>
    Public Sub Asb5AquApq07ynkx8(ByVal e As Foxtable.RibbonButtonEventArgs)
        If OO_00oOO.CurrentTable Is Nothing Then Return
        ' Only the DataTable flag flips. The per-column AllowEdit toggled by the column handler is
        ' not changed here. Example: a table-level True becomes False after one click.
        OO_00oOO.CurrentTable.DataTable.AllowEdit = Not OO_00oOO.CurrentTable.DataTable.AllowEdit
    End Sub

    Public Sub AxFU6B2pppjAVlbJ1(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.ExecuteSQL()
    End Sub

    Public Sub AuSMwlh282xbASvEb(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.AddDataTable()
    End Sub

    Public Sub AxDeAX2ijzjxB9whv(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Sort.Ascending()
    End Sub

    Public Sub AWuD4EjyRtg0d3weG(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim permission As Boolean
        permission = OO_00oOO.Functions.Execute("ZMQX", "行政_德清行政_德清大巴查询_打开")
        ' This handler exits early on refusal with its own message text, and the form is shown
        ' without a preceding Open.
        If permission = False Then
            MsgBox("你没有权限")
            Exit Sub
        End If
        OO_00oOO.Forms("班车查询").Show()
    End Sub

    Public Sub A9xEO3K5cKPs7pLkQ(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Quarter 3 from the context menu.
        Syscmd.Filter.FilterByQuarter(3)
    End Sub

    Public Sub AVhyPwe7RKNeO6trx(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.SetUKey()
    End Sub

    Public Sub AY4ok5M28dFNJtfYU(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim temp = "http://www.cnki.net/"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub

    Public Sub At7M38cYEWOKc5ipf(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context SameQuarter, the same call as the ribbon handler.
        Syscmd.Filter.SameQuarter()
    End Sub

    Public Sub AJ5SPhVm0jbV3SEQn(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.Rename()
    End Sub

    Public Sub AXw0Hh8AhDTO7qP54(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.SwitchUser()
    End Sub

    Public Sub A2Bh8hx0bplEwYFol(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.ShowRedundantValues()
    End Sub

    Public Sub ApRSdySODsBrDP933(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Equal(False)
    End Sub

    Public Sub AUd5Fa9jxaXfiz0WR(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' SetFilterTree targets MainTable, like OpenFilterTree above.
        OO_00oOO.MainTable.SetFilterTree()
    End Sub

    Public Sub A3KG4x6PNK5uaNriT(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Table.Copy is separate from Edit.Copy.
        Syscmd.Table.Copy()
    End Sub

    Public Sub ALN0wj4TqmkkBX7Hg(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim permission As Boolean
        ' This key and form differ from those in the similar handler above, so each form is gated
        ' by its own key.
        permission = OO_00oOO.Functions.Execute("ZMQX", "商务_领料_畅迪领料_打开")
        If permission = True Then
            OO_00oOO.Forms("商务模块_畅迪领料").Open()
            OO_00oOO.Forms("商务模块_畅迪领料").Show()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub

    Public Sub AALxJXWdxx2KHSncN(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Edit.Undo()
    End Sub

    Public Sub A7ym9NJFmnUtQby7Y(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The second Edit.Redo binding.
        Syscmd.Edit.Redo()
    End Sub

    Public Sub AVcgYcaKzUd7hUnQI(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Edit.Cut()
    End Sub

    Public Sub Am63JdnL4ZxYbC7R5(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.LessThan(True)
    End Sub

    Public Sub A6wxYF3dx2TlLVg5x(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context SameMonth, the same call as the ribbon handler.
        Syscmd.Filter.SameMonth()
    End Sub

    Public Sub ADLqU9kE5gEPjhC8U(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Context FilterBoolean(False), the same call as the ribbon handler.
        Syscmd.Filter.FilterBoolean(False)
    End Sub

    Public Sub AUX2KmlSGjityrg6q(ByVal e As Foxtable.RibbonButtonEventArgs)
        Dim temp = "http://ks.client.example/jcadmin/Login.aspx"
        Dim cmd As New Foxtable.Process()
        cmd.File = temp
        cmd.Start()
    End Sub

    ''' <summary>
    ''' Hides the twelve module tabs and shows 显示主菜单 so they can be restored. This list must stay
    ''' identical to the one in the show handler.
    ''' </summary>
    Public Sub AxuKVnPCgffADeKjV(ByVal e As Foxtable.RibbonButtonEventArgs)
        OO_00oOO.RibbonTabs("常用工具").Visible = False
        OO_00oOO.RibbonTabs("销售协调").Visible = False
        OO_00oOO.RibbonTabs("商务").Visible = False
        OO_00oOO.RibbonTabs("行政").Visible = False
        OO_00oOO.RibbonTabs("招聘").Visible = False
        OO_00oOO.RibbonTabs("劳资").Visible = False
        OO_00oOO.RibbonTabs("生产").Visible = False
        OO_00oOO.RibbonTabs("财务").Visible = False
        OO_00oOO.RibbonTabs("证券").Visible = False
        OO_00oOO.RibbonTabs("系统").Visible = False
        OO_00oOO.RibbonTabs("个人").Visible = False
        OO_00oOO.RibbonTabs("销售专用").Visible = False
        ' Example: running this handler and then the show handler restores all twelve tabs and
        ' hides 显示主菜单 again.
        OO_00oOO.QAT.Items("显示主菜单").Visible = True
    End Sub

End Module
