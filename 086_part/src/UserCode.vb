Option Compare Text

Public Module UserCode

    ''' <summary>
    ''' Runs for each drawn cell; when the row's beDefault equals 1, the cell gets the named style,
    ''' and rows with any other value are not styled here.
    ''' </summary>
    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)

        If (e.Row.Item("beDefault") = 1) Then
            e.Style = "默认"
        End If

    End Sub
    Public Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs)
        ' Same column list as Click, in the same order.
        Dim colNames(7) As String
        colNames(0) = "cName"
        colNames(1) = "cVenPhone"
        colNames(2) = "cVenHand"
        colNames(3) = "cVenqq"
        colNames(4) = "wechat"
        colNames(5) = "cVenFax"
        colNames(6) = "cVenEmail"
        colNames(7) = "remarks"
        ' Captions pair by index with colNames, so both arrays must keep the same order and
        ' length.
        Dim captions(7) As String
        captions(0) = "姓名"
        captions(1) = "联系电话"
        captions(2) = "手机号码"
        captions(3) = "QQ号码"
        captions(4) = "微信号"
        captions(5) = "传真"
        captions(6) = "邮箱"
        captions(7) = "备注"
        '循环赋值
        For i As Integer = 0 To colNames.Length - 1
            ' The caption for each column is picked by index from the paired arrays.
            e.DataTable.DataCols(colNames(i)).Caption = captions(i)
        Next
        '重建标题
        e.DataTable.BuildHeader()
    End Sub
    Public Sub Click(ByVal e As Foxtable.RowColEventArgs)
        '检查是否在编辑,或者已点击修改按钮
        If e.Form.Controls.Item("state").text = "编辑" And e.Row.Item("id") <> e.Form.Controls("contactId").value Then
            Dim result As DialogResult
            result = MessageBox.Show("检测到还在编辑过程中,是否放弃编辑修改?", "确认", MessageBoxButtons.OKCancel)

            ' OK discards the pending edit: button5 is re-enabled, button6 disabled, and the
            ' clicked row is then loaded below.
            If result = DialogResult.OK Then
                e.Form.Controls("button5").enabled = True
                e.Form.Controls("button6").enabled = False
            Else
                ' Cancel keeps the pending edit, leaving fields, buttons and contactId unchanged.
                Exit Sub
            End If
        End If

        Dim colNames(7) As String
        colNames(0) = "cName"
        colNames(1) = "cVenPhone"
        colNames(2) = "cVenHand"
        colNames(3) = "cVenqq"
        colNames(4) = "wechat"
        colNames(5) = "cVenFax"
        colNames(6) = "cVenEmail"
        colNames(7) = "remarks"

        '循环赋值
        For i As Integer = 0 To colNames.Length - 1
            ' Form controls carry the same names as the table columns.
            e.Form.Controls(colNames(i)).text = e.Row(colNames(i))
            ' Each field is set read-only after loading, so selecting a row shows it for viewing
            ' only.
            e.Form.Controls(colNames(i)).ReadOnly = CType(1, Foxtable.BooleanEnum)
        Next

        '单选
        If (e.Row.Item("beDefault") = 1) Then
            ' beDefault of 1 checks the box; any other value clears it.
            e.Form.Controls("CheckBox1").checked = True

        Else
            e.Form.Controls("CheckBox1").checked = False
        End If
        e.Form.Controls("CheckBox1").ReadOnly = CType(1, Foxtable.BooleanEnum)

        '隐藏域联系人Id
        e.Form.Controls("contactId").value = e.Row.Item("id")
        ' contactId now holds this row's id, which the next Click compares against to detect
        ' leaving an edited contact.
        e.Form.Controls("button5").enabled = True

    End Sub

End Module
