' After the form loads, fills the sign-in counters and reloads the staff table with sales staff
' who have not signed in. The second table's rows drive both the on-time count and that exclusion
' list.
Option Compare Text
Imports Foxtable
Imports Foxtable.Util
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports Foxtable.OO_00oOO
Imports System.Data

Public Module UserCode

    Public Sub AfterLoad(ByVal e As LoadEventArgs)
        ' The total is simply the number of rows loaded into the form's own table.
        e.Form.Controls("今日签到人数").text = e.DataTable.DataRows.Count
        Dim 打卡表 As Table = OO_00oOO.Tables(e.Form.Name & "_Table2")
        ' With no sign-in rows, the on-time count, the absent list and the captions are all left
        ' untouched.
        If 打卡表.Rows.Count>0 Then
       
       ' Only the current row's day is used; the cutoff built from it is 08:01:00, so a sign-in at
       ' 08:00:59 still counts as on time.
       Dim createTime As Date = 打卡表.Current("createTime").Date
        'create的正常时间 8点截止
        Dim 正常时间 as  Date= new Date(createTime.Year,createTime.Month,createTime.Day,8,1,0)
        打卡表.Sort="createTime desc"
        '正常签到 打卡时间<8点（考勤上班时间）
         e.Form.Controls("正常签到人数").text = 打卡表.Compute("count(staffId)", "createTime < '"& 正常时间 &"'")

        '让今日未到表只显示未到人员
        Dim 员工表 As Table = OO_00oOO.Tables(e.Form.Name & "_Table3")
        
        ' The staffId values come joined by "|"; each goes into the not in list quoted, as 员工编号 is text.
        Dim currentStaffIds As String = "'" & 打卡表.DataTable.GetComboListString("staffId", "").Replace("'", "''").Replace("|", "','") & "'"
        员工表.DataTable.LoadFilter = "职员身份 ='销售' and salesSign = 1 and 员工编号 not in(" & currentStaffIds & ")"
        员工表.DataTable.Load()


            ' The header is rebuilt after renaming so the new captions show.
            e.DataTable.DataCols("staffId").Caption = "员工编号"
            e.DataTable.DataCols("createTime").Caption = "签到时间"
            e.DataTable.BuildHeader()
        End If
    End Sub

End Module
