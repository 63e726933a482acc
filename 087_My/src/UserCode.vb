' Colors grid cells by whether a row has already been used and by its inspection status, and on
' double-click copies a material row into form controls for one outbound entry. Before copying, it
' refuses a row already present in the detail table, matching on material number and batch. Option
' Compare Text makes the string comparisons here case-insensitive.
Option Compare Text
Imports Foxtable.Extension
Imports Foxtable
Imports Foxtable.WinForm
Imports Foxtable.Web
Imports System.Windows.Forms

Public Module UserCode
    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        ' The used-row style takes precedence, and returning here skips the inspection-status
        ' styles.
        If e.Row("是否已调用") = "是" Then
            e.Style = "已调用"
            Return
        End If

        If e.Col.Name = "inspectionStatus" Then
            If e.Row(e.Col.Name) = "待验" Then
                e.Style = "待验未放行"

            End If

            If e.Row(e.Col.Name) = "合格" Then
                e.Style = "合格已放行"

            End If
            If e.Row(e.Col.Name) = "不合格" Then
                e.Style = "不合格不放行"

            End If
        End If
    End Sub

    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        Dim dt As Foxtable.DataTable
        dt = DataTables("物料管理子表")


        Dim cInvId As Integer
        cInvId = e.Row("cInvId")

        e.Form.Controls("cInvId").Value = cInvId

        Dim BN As String
        BN = e.Row("batchNum")

        ' With no batch number, a duplicate is any detail row with the same material number;
        ' otherwise both material and batch must match.
        If BN Is Nothing Or BN = "" Then

            If dt.Find("物料编号=" & cInvId, "", 0) IsNot Nothing Then
                MsgBox("该条目已在本出库单上了,无法重复添加")
                Exit Sub
            End If
        Else
            ' Single quotes are doubled so the batch stays a valid filter literal, so A'1 becomes
            ' 'A''1'.
            If dt.Find("物料编号=" & cInvId & " and 批号 ='" & BN.Replace("'", "''") & "'", "", 0) IsNot Nothing Then
                MsgBox("该条目已在本出库单上了,无法重复添加")
                Exit Sub
            End If
        End If


        e.Form.Controls("主单位最大值").text = e.Row("cInvNum")
        e.Form.Controls("第二单位最大值").text = e.Row("cInvNum2")
        e.Form.Controls("物料编号").value = cInvId
        e.Form.Controls("批号").text = e.Row("batchNum")
        e.Form.Controls("CAS").text = e.Row("CAS")
        e.Form.Controls("生产厂家").text = e.Row("factoryName")
        e.Form.Controls("存放位置").text = e.Row("place") & "; " & e.Row("remark3")

        Dim lastUnsetDate As Date
        lastUnsetDate = #1/1/2000#

        ' Dates not later than lastUnsetDate count as unset, and the control is cleared.
        If e.Row("enabledDate") > lastUnsetDate Then
            e.Form.Controls("有效日期").value = e.Row("enabledDate")
        Else
            e.Form.Controls("有效日期").value = Nothing
        End If

        e.Form.Controls("质检状态").text = e.Row("inspectionStatus")

        Dim tabControl1 As Foxtable.WinForm.TabControl = e.Form.Controls("tabControl1")
        ' The tab index is zero-based, so 1 shows the second page once the fields are filled.
        tabControl1.SelectedIndex = 1



    End Sub
End Module
