' Event handlers for forms that toggle controls, filter, load and edit rows, and import a
' spreadsheet into a grid. Most handlers reach their grid through the name pattern form name plus
' "_Table1", "_Table2" and so on, so they only work on forms whose tables follow it. Data passes
' between forms through the shared Vars store, and some handlers run others by calling
' PerformClick on a button. Option Compare Text makes string comparisons such as s = "" or the
' filter on fixed values case-insensitive.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode
    Sub AvtoGiTynBAh7WFH2(ByVal e As ControlEventArgs)
        Dim dt As Table = Tables(e.Form.Name & "_Table1")
        Dim dr As Row
        For Each dr In dt.Rows
            dr.Checked = False
        Next

    End Sub
    Sub A2wU3Oir57bPXbRr7(ByVal e As ControlEventArgs)
        ' The connection function runs before the window-opening function, whose extra argument 1
        ' is passed through as given.
        Functions.Execute("连接精武门最高数据源")

        Functions.Execute("打开窗口通用方法", "劳资模块_人员档案_合同管理", 1)
    End Sub

    ''' <summary>
    ''' Puts the form into edit mode: the three text boxes, the save button and the cancel button
    ''' are enabled, and the edit-mode button is disabled.
    ''' </summary>
    Sub ALJ1Lyym99Jr2ynyv(ByVal e As ControlEventArgs)
        '设置状态
        e.Form.Controls("TextBox5").Enabled = True

        '设置状态
        e.Form.Controls("TextBox6").Enabled = True

        '设置状态
        e.Form.Controls("TextBox7").Enabled = True

        '设置状态
        e.Form.Controls("按钮保存编辑").Enabled = True

        '设置状态
        e.Form.Controls("按钮取消").Enabled = True

        '设置状态
        e.Form.Controls("按钮编辑模式").Enabled = False

    End Sub
    Sub A7yj4ZdF7J89Kfb6w(ByVal e As ControlEventArgs)

        Vars("窗口传递参数文本") = "新增"
        Forms("销售模块_特殊费用编辑").Show()
    End Sub
    Sub AU4MhVXJd0ETAphba(ByVal e As ControlEventArgs)
        Dim s As String = e.Sender.text
        Dim sql As String
        Dim cols As String() = {"realname"}
        For Each strCol As String In cols
            ' Builds " or col like '%text%'" for each column, with single quotes doubled. For text
            ' ab it gives " or realname like '%ab%'". Trimming spaces, then 'o', then 'r' removes
            ' the leading "or", leaving " realname like '%ab%'". Empty text gives like '%%'.
            sql = sql & " or " & strCol & " like '%" & Replace(s, "'", "''") & "%'"
        Next strCol
        '删除first
        sql = sql.Trim.Trim("o"c).Trim("r"c)


        Tables(e.Form.Name & "_Table2").Filter = sql
    End Sub
    Sub AC4WnslnJ9OYVJcrh(ByVal e As ControlEventArgs)
        ' The button caption is assembled from the current values of the y, quarter and drugType
        ' controls.
        e.Form.Controls("Button1").Text = "生成" & e.Form.Controls("y").Value & "年" & e.Form.Controls("quarter").Value & e.Form.Controls("drugType").Value & "人员盘点数据"
    End Sub
    Sub AGkcoOODttts7BTdX(ByVal e As ControlEventArgs)

        Dim tableTemp As Table = Tables(e.Form.Name & "_Table1")

        ' In a single-line If, both MsgBox and Return run only when the condition holds.
        If tableTemp.Current Is Nothing Then MsgBox("尚未选择人员") : Return

        If tableTemp.Current("beLocked") = 1 Then MsgBox("已锁定,无法新增差额") : Return


        '获取信息
        Dim Id_ As String = tableTemp.Current("员工编号")
        Dim Name_ As String = tableTemp.Current("员工姓名")

        Dim iYear_ As String = tableTemp.Current("年")

        Dim iMonth_ As String = tableTemp.Current("月")

        Dim bigCompany_ As String = tableTemp.Current("所属公司")
        ' The value is converted implicitly to Integer, so a fractional base is rounded.
        Dim jishu_ As Integer = tableTemp.Current("社保基数")
        Dim isocialType_ As String = tableTemp.Current("社保类型")

        '过滤记录
        Tables(e.Form.Name & "_Table1").Filter = "员工编号 ='" & Replace(Id_, "'", "''") & "'"
        Dim row1 As Row = Tables(e.Form.Name & "_Table1").AddNew()
        '填充信息 

        row1("员工编号") = Id_
        row1("员工姓名") = Name_
        row1("年") = iYear_
        row1("月") = iMonth_
        row1("所属公司") = bigCompany_
        row1("社保基数") = jishu_
        row1("社保类型") = isocialType_
        row1("是否计入工资") = "是"
        ' The new row gets id 0 and the flag 是否计入工资 set to "是".
        row1("id") = 0

    End Sub
    Sub AfvYs53nTIBL2uEAI(ByVal e As ControlEventArgs)

        e.Form.Controls("location").Value = ""
        ' The location box is cleared, then the table is reloaded with only rows where beDel=0.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel=0"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Sub Am3q3AXKIZStziSyb(ByVal e As ControlEventArgs)
        Vars("窗口传递参数文本") = "新增"
        Forms("个体户管理_编辑").Show()

    End Sub
    Sub ARdnVcsAEzIjU90OY(ByVal e As ControlEventArgs)
        Dim s As String = e.Form.Controls("belongedCompany").text
        If s = "" Then
            MsgBox("请先选择所属公司")
            e.Form.Controls("belongedCompany").Select()
        Else
            ' The company is stored only when one is chosen. Otherwise focus moves to the company
            ' box.
            Vars("窗口传递参数文本") = s
        End If
    End Sub
    Sub AZJuCQ0raLogPssf4(ByVal e As ControlEventArgs)
        ' Does nothing when no row is selected.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
        Tables(e.Form.Name & "_Table1").Current.Delete()
    End Sub
    Sub A04bZXacmHmC5HkBc(ByVal e As ControlEventArgs)
        Dim s As String = e.Sender.text
        Dim sql As String
        Dim cols As String() = {"firstSalor", "secondSalor", "thirdSalor", "endName"}
        For Each strCol As String In cols
            sql = sql & " or " & strCol & " Like '%" & Replace(s, "'", "''") & "%'"
        Next strCol
        '删除first
        sql = sql.Trim.Trim("o"c).Trim("r"c)


        Tables(e.Form.Name & "_Table1").Filter = sql
    End Sub
    Sub AJYvVVO3SimnXTADi(ByVal e As ControlEventArgs)
        If e.Form.Controls("屏蔽离职协调员").checked = True Then
            Tables(e.Form.Name & "_Table11").Filter = " 雇佣状态= '在职'"
        Else
            ' A blank filter removes the on-duty restriction, so the table shows every row.
            Tables(e.Form.Name & "_Table11").Filter = " "
        End If

    End Sub
    Sub ASiZa3n3LmzTEezB8(ByVal e As ControlEventArgs)
        Dim s As String = e.Sender.text

        ' Two specific values enable button1 and disable button2. Any other text does the reverse.
        If s = "上海" Or s = "德清" Then
            e.Form.Controls("button1").enabled = True
            e.Form.Controls("button2").enabled = False
        Else
            e.Form.Controls("button1").enabled = False
            e.Form.Controls("button2").enabled = True
        End If

    End Sub

    Sub AF6KIZyzsbDA9m4LI(ByVal e As ControlEventArgs)
        Dim tb As Table = Tables(e.Form.Name & "_Table1")

        ' DeleteFor is called with an empty condition before the columns are dropped, so the table
        ' is rebuilt from the workbook header.
        tb.DataTable.DeleteFor("")
        '删除列
        Dim listColName As New List(Of String)
        ' The names are copied to a list first, because deleting from DataCols while enumerating
        ' tb.Cols would change the collection being iterated.
        For Each col As Col In tb.Cols
            listColName.Add(col.Name)
        Next col
        For Each s As String In listColName
            tb.DataTable.DataCols.Delete(s)
        Next s

        '选择文件
        Dim ofd As New System.Windows.Forms.OpenFileDialog()
        ofd.Filter = "Excel文件|*.xls;*.xlsx"

        Dim fileName As String
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            fileName = ofd.FileName
        Else
            Return
        End If


        Dim maxRow As Integer = 20000
        Dim mybook As New Foxtable.XLS.Book(fileName)
        Dim sheetIndex As Integer = 0
        Dim mysheet As Foxtable.XLS.Sheet = mybook.Sheets(sheetIndex)
        '获取标题
        Dim dicTitle As New Generic.Dictionary(Of Integer, String)
        Dim colIndex As Integer = 0
        Dim endColIndex As Integer
        While (True)
            ' Header cells in row 0 are read left to right with CR, LF, tab and spaces removed.
            ' The first blank cell ends the header.
            Dim strCell As String = mysheet(0, colIndex).Text.Trim.Replace(ChrW(13), "").Replace(" ", "").Replace(ChrW(9), "").Replace(ChrW(10), "")
            If strCell = "" Then
                endColIndex = colIndex
                Exit While
            End If
            dicTitle.Add(colIndex, strCell)
            tb.DataTable.DataCols.Add(strCell, GetType(String), 100)
            colIndex = colIndex + 1
            ' A column is added at index 50 before this check exits, so at most 51 columns are
            ' created.
            If colIndex > 50 Then Exit While
        End While

        '获取行数
        Dim endRowIndex As Integer
        ' Scans column 0 from row 1 for the first blank. With no blank, the loop ends at 20001,
        ' giving 20000 data rows.
        For endRowIndex = 1 To maxRow
            If mysheet(endRowIndex, 0).Text = "" Then
                Exit For
            End If
        Next

        '新增
        If endRowIndex > 1 Then
            tb.AddNew(endRowIndex - 1)
        Else
            Return
        End If

        For r As Integer = 1 To endRowIndex - 1
            Dim row As Row = tb.Rows(r - 1)
            For Each c As Integer In dicTitle.Keys
                row(dicTitle(c)) = mysheet(r, c).Text
            Next
        Next
    End Sub
    Sub APIrpQ7UZeB6CSV8W(ByVal e As FormEventArgs)
        ' Sets the default range to the last three months as yyyy-MM-dd text, then clicks refresh
        ' to load. The column formats are set after the load.
        e.Form.Controls("beginDate").Value = Date.Now.AddMonths(-3).ToString("yyyy-MM-dd")
        e.Form.Controls("endDate").Value = Date.Now.ToString("yyyy-MM-dd")

        e.Form.Controls("刷新").PerformClick()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        Tables(e.Form.Name & "_Table1").DataTable.DataCols("transTime").SetDateTimeFormat(DateTimeFormatEnum.DateOnly)
        Tables(e.Form.Name & "_Table1").DataTable.DataCols("createTime").SetDateTimeFormat(DateTimeFormatEnum.DateTime)
    End Sub
    Sub AwP6A7RC2HcGiaZ38(ByVal e As ControlEventArgs)
        e.Form.Close()
    End Sub
    Sub A1ZzMcg2VYc4R5BlC(ByVal e As ControlEventArgs)

        ' Checks the six fields in order. The first empty one shows its message and nothing is
        ' saved.
        If e.Form.Controls("积极性1").text = "" Then
            MessageBox.Show("尚未填写工作积极性")
        ElseIf e.Form.Controls("学习能力1").text = "" Then
            MessageBox.Show("尚未填写学习能力")
        ElseIf e.Form.Controls("沟通能力1").text = "" Then
            MessageBox.Show("尚未填写沟通能力")
        ElseIf e.Form.Controls("执行力1").text = "" Then
            MessageBox.Show("尚未填写执行力")
        ElseIf e.Form.Controls("并发能力1").text = "" Then
            MessageBox.Show("尚未填写并发能力")
        ElseIf e.Form.Controls("特殊关注1").text = "" Then
            MessageBox.Show("尚未填写特殊关注")
        Else
            Tables("MK006_新员工胜任度评估_Table2").Current("积极性1") = e.Form.Controls("积极性1").text
            Tables("MK006_新员工胜任度评估_Table2").Current("学习能力1") = e.Form.Controls("学习能力1").text
            Tables("MK006_新员工胜任度评估_Table2").Current("沟通能力1") = e.Form.Controls("沟通能力1").text
            Tables("MK006_新员工胜任度评估_Table2").Current("执行力1") = e.Form.Controls("执行力1").text
            Tables("MK006_新员工胜任度评估_Table2").Current("并发能力1") = e.Form.Controls("并发能力1").text
            Tables("MK006_新员工胜任度评估_Table2").Current("特殊关注1") = e.Form.Controls("特殊关注1").text
            ' The detail row is saved first. Then the main row's status column, named by
            ' Vars("MK006_阶段") plus "状态", is set to 4 and saved.
            Tables("MK006_新员工胜任度评估_Table2").Current.Save()
            Tables("MK006_新员工胜任度评估_Table1").Current(Vars("MK006_阶段") & "状态") = 4

            Tables("MK006_新员工胜任度评估_Table1").Current.Save()
            MessageBox.Show("提交成功")
            e.Form.Close()
        End If

    End Sub
    Sub AjVnXedMMbXLfHhmr(ByVal e As FormEventArgs)
        '0.修改列名
        Dim tbT1 As Table = Tables(e.Form.Name & "_Table1")

        tbT1.Cols("belongedCompany").Caption = "申请人列表"
        ' BuildHeader is called after the captions change.
        tbT1.DataTable.BuildHeader()


        Dim arrColT2 As String() = {"staffId", "staffName", "belongedCompany"}
        Dim arrColT2CapiN As String() = {"员工编号", "员工姓名", "可查看申请人"}
        ' The two arrays are parallel: the caption at index i goes to the column at index i.
        For i As Integer = 0 To arrColT2.Length - 1
            Tables(e.Form.Name & "_Table2").Cols(arrColT2(i)).Caption = arrColT2CapiN(i)
        Next
        Tables(e.Form.Name & "_Table2").DataTable.BuildHeader()


    End Sub

    Sub ARH7LuwdRG2DmDu5y(ByVal e As ControlEventArgs)
        ' The week text is matched with like and its quotes doubled. The province comes from the
        ' current row of another form's table.
        Tables(e.Form.Name & "_table3").DataTable.LoadFilter = "工作周  like '%" & Replace(e.Form.Controls("TextBox2").text, "'", "''") & "%' and 省份='" & Tables("内勤模块_代表计划管理_table1").Current("省份") & "'and 年度=2016"

        Tables(e.Form.Name & "_table3").DataTable.Load()

    End Sub

    Sub AdyJwqZyJs9AQKE8H(ByVal e As ControlEventArgs)
        Dim dt As Table = Tables(e.Form.Name & "_Table1")

        Dim dr As Row
        For Each dr In dt.Rows
            dr.Checked = True
        Next
    End Sub

    Sub Apou9AU9RVPxbKHt3(ByVal e As ControlEventArgs)


        e.Form.Controls("ComboBox1").Value = "全部"
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "hdf.beDel=0 and h.id <> 2364"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        ' The sort is applied after the load, by province and then fullname.
        Tables(e.Form.Name & "_Table1").Sort = "province,fullname asc"


    End Sub
    Sub AY9a4Uwjd15R0y7XT(ByVal e As ControlEventArgs)
        ' Runs whatever button4's click handler does.
        e.Form.Controls("button4").performClick()

    End Sub
    Sub AQivEc0OsZWChNRO1(ByVal e As ControlEventArgs)
        e.Form.Controls("刷新").PerformClick()
    End Sub
    Sub AhX2wTOcc45aLN9L4(ByVal e As ControlEventArgs)
        ' The combo list is whatever the year-list function returns for the argument 2023.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2023)
    End Sub

End Module
