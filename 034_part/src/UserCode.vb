' Handles a grid row double-click: after confirmation, links the form's request ID to the clicked
' row's identity, then refreshes the detail form if it is open.
Imports Foxtable
Imports Foxtable.Database
Imports Foxtable.BLL
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports My

Public Module UserCode
    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        Dim RequestId As Integer = e.Form.Controls("requestId").value
        Dim ResumeId As Integer = e.Row("_Identify")
        Dim Position As String = e.Form.Controls("job").text
        ' The Then branch is empty, so only a False answer matters and it ends the sub.
        If OO_00oOO.Functions.Execute("按钮确定", "是否将【" & Position & "】岗位跟候选人【" & e.Row("姓名") & "】进行关联?") Then
        Else
            Exit Sub
        End If
        If OO_00oOO.Functions.Execute("创建销售招聘需求和简历关联", RequestId, ResumeId) Then
            MsgBox("关联成功")
        End If

        ' This refresh runs even when linking fails.
        If OO_00oOO.Forms("招聘模块_销售招聘需求_详情").Opened = True Then
            OO_00oOO.Forms("招聘模块_销售招聘需求_详情").Controls("Button1").PerformClick()
        End If
    End Sub
End Module
