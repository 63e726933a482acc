' When a row is checked or unchecked, adds or removes its values in controls on a form, so each
' control holds a separator-joined list of the checked rows' values. The form name, the
' pipe-separated source fields, the matching target control names and the separator are read from
' shared Vars entries, which must be set before rows are checked.
Option Compare Text
Imports Foxtable

Public Module UserCode
    Public Sub AfterCheckRow(ByVal e As Foxtable.RowColEventArgs)
        '传递单选多选结果
        Dim 来源字段 As String = Vars("通用模块_传递数据来源字段")
        Dim 接收目标字段 As String = Vars("通用模块_传递控件接收字段")
        Dim 分隔符 As String = Vars("通用模块_传递多选分割符")
        ' Fields and controls are paired by position, so the target list needs at least as many
        ' names as the source list.
        Dim sourceFields() = 来源字段.Split("|")
        Dim targetControls() = 接收目标字段.Split("|")
        For i As Integer = 0 To sourceFields.Length - 1
            If e.Row.Checked = True Then
                ' An empty control takes the value with no separator; later values are appended
                ' after the separator unless already contained, so "A" becomes "A,B".
                If Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value = "" Then
                    Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value += e.Row(sourceFields(i))
                Else
                    If Not Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value.Contains(e.Row(sourceFields(i))) Then
                        Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value += (分隔符 & e.Row(sourceFields(i)))
                    End If
                End If

            Else
                ' Removal tries the middle, last, first and sole-value forms in turn, so "A,B,C"
                ' loses ",B" to give "A,C".
                If Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value.Contains(分隔符 & e.Row(sourceFields(i)) & 分隔符) Then
                    Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value = Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value.Replace(分隔符 & e.Row(sourceFields(i)), "")
                ElseIf Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value.Contains(分隔符 & e.Row(sourceFields(i))) Then
                    Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value = Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value.Replace(分隔符 & e.Row(sourceFields(i)), "")
                ElseIf Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value.Contains(e.Row(sourceFields(i)) & 分隔符) Then
                    Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value = Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value.Replace(e.Row(sourceFields(i)) & 分隔符, "")
                ElseIf Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value.Contains(e.Row(sourceFields(i))) Then
                    Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value = Forms(Vars("通用模块_传递窗口名称")).Controls(targetControls(i)).value.Replace(e.Row(sourceFields(i)), "")
                End If
            End If
        Next
    End Sub

End Module
