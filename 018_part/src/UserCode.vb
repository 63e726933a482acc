' Picks a Foxtable cell's drawing style from its column name and value. The row-type style is
' applied first, and each later matching check overwrites e.Style, so the last matching rule wins.
' Option Compare Text makes the = comparisons text-based, but String.Contains is unaffected.
Option Compare Text
Imports Foxtable
Public Module UserCode

    Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        If e.Row("sType") = "非固" Then
            e.Style = "非固"
        End If

        Dim ChagesString As String
        Dim EditString As String = "|sSiteId|sSite|sFirstDutyName|sRemark|newDeviceNum"
        ChagesString = "sDeviceNum|sProductNum|sProduceDate|sPower|cMakerName|isIdle|isUseful|isLabeled|lastConfirmTime"
        ' Matching is by substring, so any column name that occurs anywhere inside these lists
        ' gets the style, not only whole entries. The editable list takes precedence over the
        ' direct-edit list.
        If EditString.Contains(e.Col.Name) Then
            e.Style = "可编辑"
        ElseIf ChagesString.Contains(e.Col.Name) Then
            e.Style = "可直接编辑"
        ElseIf e.Col.Name.Contains("extend") Then
            e.Style = "可直接编辑"
        End If

        If e.Col.Name = "sStyleRemarks" Then
            e.Style = "可直接编辑"
        End If

        If e.Col.Name = "isIdle" AndAlso e.Text = "是" Then
            e.Style = "闲置"
        End If
        If e.Col.Name = "isUseful" AndAlso (e.Text = "无法使用" Or e.Text = "维修中") Then
            e.Style = "无法使用"
        End If
        If e.Col.Name = "isLabeled" AndAlso (e.Text = "无" Or e.Text = "") Then
            e.Style = "无标签"
        End If

        If e.Col.Name = "lastConfirmTime" Then
            Dim lastConfirmTime As DateTime
            ' Values before the year-2000 cutoff count as never confirmed. Otherwise a
            ' confirmation older than two months is flagged: one made three months ago gives an
            ' AddMonths(2) result still earlier than Now.
            If e.Row(e.Col.Name) < #1/1/2000# Then
                e.Style = "未确认"
            Else
                lastConfirmTime = CDate(e.Row(e.Col.Name))
                If lastConfirmTime.AddMonths(2) < Now Then
                    e.Style = "未确认"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The load and edit handlers are empty, so these events get no handling.
    ''' </summary>
    Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs)


    End Sub


    Sub PrepareEdit(ByVal e As Foxtable.RowColEventArgs)

    End Sub

    Sub AfterEdit(ByVal e As Foxtable.RowColEventArgs)

    End Sub

End Module
