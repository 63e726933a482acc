Imports System.IO
Imports Foxtable
Imports Xunit

''' <summary>023_Foxtable, the jobs of shared/jobs/jobs-023-q02.md: each raised through its handler as the host binds it.</summary>
Public Class Part023Q02Tests

    ''' <summary>A session with 023 loaded; with grants, the user E001 holding those permission tokens is signed in.</summary>
    Private Shared Function Begin(Optional ByVal grants As String = Nothing, Optional ByVal role As String = "专员") As String
        Dim dir As String = Start("023_Foxtable")
        If grants IsNot Nothing Then
            Connections.Add(DtSourceOne, Path.Combine(dir, "data.db"))
            Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 角色 text, 授权 text)",
                 "insert into 基础档案_员工 (员工编号, 员工姓名, 角色, 授权) values ('E001', '张三', '" & role & "', '" & grants & "')")
            Host.OpenApplication("E001")
        End If
        Return dir
    End Function

    ''' <summary>A control of the form, its event bound to a handler (the designer's work).</summary>
    Private Shared Function Ctl(Of T As {WinForm.Control, New})(ByVal f As WinForm.Form, ByVal name As String, Optional ByVal handler As String = Nothing, Optional ByVal eventName As String = "Click") As T
        Dim c As T = f.Controls.Add(Of T)(name)
        If handler IsNot Nothing Then c.Bind(eventName, handler)
        Return c
    End Function

    Private Shared Function Msgs(ByVal action As Action, Optional ByVal result As Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK) As List(Of String)
        Return MessageBoxes.Answer(action, result)
    End Function

    Private Shared Function Col(ByVal t As Table, ByVal name As String) As String()
        Return t.Rows.Select(Function(r) CStr(r(name) & "")).ToArray()
    End Function

    ' J023.RECR.1
    <Fact>
    Public Sub TalentSearchLoadsTheTenNewestMatchesAndNeedsACriterion()
        Begin()
        Exec("create table 人才 (_Identify integer primary key, 姓名 text, 联系电话 text)")
        For i As Integer = 1 To 12
            Exec("insert into 人才 (姓名, 联系电话) values ('张" & i & "', '13" & i & "')")
        Next
        Exec("insert into 人才 (姓名, 联系电话) values ('O''Neil', '1')")
        Dim f As WinForm.Form = Forms.Add("V招聘模块_招聘人才库")
        Dim name As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "姓名")
        Ctl(Of WinForm.TextBox)(f, "联系电话")
        Dim search As WinForm.Button = Ctl(Of WinForm.Button)(f, "检索", "AjIHF4ia1128HRrco")
        Dim t As Table = Host.AddTable("V招聘模块_招聘人才库_Table1", "", "Select * From 人才")
        Assert.Equal({"请数据检索信息"}, Msgs(Sub() search.PerformClick()))
        Assert.Equal(0, t.Rows.Count)
        name.Text = "张"
        search.PerformClick()
        Assert.Equal(10, t.Rows.Count)
        Assert.Equal("张12", t.Rows(0)("姓名"))
        name.Text = "O'N"
        search.PerformClick()
        Assert.Equal({"O'Neil"}, Col(t, "姓名"))
    End Sub

    <Fact>
    Public Sub TalentPrevPageLoadsTheNewerPageAndShowsItsNumber()
        Begin()
        Exec("create table 人才 (_Identify integer primary key, 姓名 text)")
        For i As Integer = 1 To 5
            Exec("insert into 人才 (姓名) values ('p" & i & "')")
        Next
        Dim f As WinForm.Form = Forms.Add("V招聘模块_招聘人才库")
        Dim box As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "TextBox1")
        Dim prev As WinForm.Button = Ctl(Of WinForm.Button)(f, "上一页", "Ajq4KCkkrk0ezvuhi")
        Dim t As Table = Host.AddTable("V招聘模块_招聘人才库_Table1", "", "Select * From 人才")
        t.DataTable.LoadTop = 2
        t.DataTable.LoadPage = 2
        prev.PerformClick()
        Assert.Equal(1, t.DataTable.LoadPage)
        Assert.Equal("2/3", box.Value)
        Assert.Equal({"p3", "p2"}, Col(t, "姓名"))
    End Sub

    <Fact>
    Public Sub ForeignMobileUncheckedClearsAnInvalidNumber()
        Begin()
        Exec("create table 人才 (_Identify integer primary key, isForeignMobile integer, 联系电话 text)", "insert into 人才 (联系电话) values ('12ab')")
        Dim f As WinForm.Form = Forms.Add("简历")
        Dim box As WinForm.CheckBox = Ctl(Of WinForm.CheckBox)(f, "国外", "AfK1EclQEQOKkuLxV", "CheckedChanged")
        Dim t As Table = Grid("V招聘模块_招聘人才库", "Select * From 人才")
        box.Checked = True
        box.Raise("CheckedChanged")
        Assert.Equal(1, CInt(t.Current("isForeignMobile")))
        box.Checked = False
        box.Raise("CheckedChanged")
        Assert.Equal(0, CInt(t.Current("isForeignMobile")))
        Assert.Equal("", t.Current("联系电话") & "")
        t.Current("联系电话") = "13800000000"
        box.Raise("CheckedChanged")
        Assert.Equal("13800000000", t.Current("联系电话"))
    End Sub

    ' J023.RECR.3
    <Fact>
    Public Sub OfferTemplateOpensOnlyWithThePermission()
        Begin("【招聘_人才中心_简历库_录用通知模板编辑】")
        Dim f As WinForm.Form = Forms.Add("简历库")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "模板", "AQ4O6QIZ8xUDQ1aZs")
        Forms.Add("通用邮件模板新")
        b.PerformClick()
        Assert.Equal("销售录用通知模板", Vars("窗口传递参数文本"))
        Assert.True(Forms("通用邮件模板新").Opened)
        Forms("通用邮件模板新").Close()
        _初始加载权限 = ""
        Assert.Equal({"您没有权限"}, Msgs(Sub() b.PerformClick()))
        Assert.False(Forms("通用邮件模板新").Opened)
    End Sub
End Class
