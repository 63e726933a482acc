' Handles a double-click on a picker row by pushing that row into the already open
' rule-configuration form. The number in Vars("窗口传递参数数字") selects the mode: 0 fills that form's
' hospital and office fields, and 1 appends period tags to its rule text.
Option Compare Text
Imports Foxtable

Public Module UserCode
    Sub DoubleClick(ByVal e As RowColEventArgs)
      ' Any value other than 0 or 1 matches neither branch, so nothing is copied and the picker
      ' stays open.
      Dim type As Integer = Vars("窗口传递参数数字")

        If forms("销售模块_提成特殊计算规则配置").opened = False Then
            MessageBox.Show("请先打开提成特殊计算规则配置窗口")
            Exit Sub
        Else

            If type = 0 Then
                Forms("销售模块_提成特殊计算规则配置").Controls("hid").Value = e.Row("hospitalId")
                Forms("销售模块_提成特殊计算规则配置").Controls("officeId").Value = e.Row("id")
                Forms("销售模块_提成特殊计算规则配置").Controls("hName").Value = e.Row("医院")
                Forms("销售模块_提成特殊计算规则配置").Controls("officeName").Value = e.Row("科室")
                e.Form.close
            ElseIf type = 1 Then
                Dim c1 As Boolean = e.Form.Controls("c1").Checked()
                Dim c2 As Boolean = e.Form.Controls("c2").Checked()
                Dim ruleTags As String
                If c1 = False And c2 = False Then
                    MessageBox.Show("请先选择标签是本期/同期！")
                    Exit Sub
                End If

                If c1 Then
                    ' ruleTags starts as Nothing, which concatenation treats as empty. With row id
                    ' 7 and both boxes ticked it becomes "[#本期#7][#同期#7]".
                    ruleTags += "[#本期#" & e.Row("id") & "]"
                End If

                If c2 Then
                    ruleTags += "[#同期#" & e.Row("id") & "]"
                End If


                ' The tags are appended rather than replacing the text, so repeated picks add to
                ' the existing rule.
                Forms("销售模块_提成特殊计算规则配置").Controls("rule").Value += ruleTags
                e.Form.close
            End If
        End If

    End Sub

End Module
