Imports System.IO
Imports Foxtable

''' <summary>Does the host's part: points the data sources at a SQLite file, opens the application (024's start
''' sets the signed-in user), opens a form bound to a table and raises one of part 001's events, then prints
''' what the application's code did.</summary>
Module Start
    Sub Main()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "foxtable-start")
        Directory.CreateDirectory(dir)
        ' Removes the database left by an earlier run, so the create table statements below do not
        ' meet tables that already exist.
        File.Delete(Path.Combine(dir, "data.db"))
        ProjectPath = dir & Path.DirectorySeparatorChar
        ' Both connections point at the same file, so the default source and DtSourceOne see the
        ' same tables.
        Connections.Add("", Path.Combine(dir, "data.db"), ConnectionTypeEnum.Foxtable)
        Connections.Add(DtSourceOne, Path.Combine(dir, "data.db"))

        Dim sql As New SQLCommand
        ' The statements run in this order, so each table exists before its insert.
        For Each s As String In {"create table 基础档案_员工 (员工编号 text, 员工姓名 text, 角色 text, 授权 text)",
                                 "insert into 基础档案_员工 values ('E001', '张三', '经理', '【销售_架构】')",
                                 "create table 员工 (_Identify integer primary key, 部门代码 text, 职位 text, 员工姓名 text, 员工编号 text)",
                                 "insert into 员工 values (1, 'D01', '专员', '张三', 'E001'), (2, 'D02', '经理', '李四', 'E002')",
                                 "create table 记录 (员工编号 text, 内容 text)",
                                 "insert into 记录 values ('E001', '入职'), ('E002', '调岗'), ('E001', '转正')"}
            sql.CommandText = s
            sql.ExecuteNonQuery()
        Next
        Host.OpenApplication("E001")
        Console.WriteLine("Signed in: " & _UserName & " (" & _UserID & ", " & _UserRole & ")")
        ' Both forms are registered before the first is opened and before the double-click, whose
        ' result reads the second form's Opened.
        For Each f As String In {"销售协调销售架构管理", "销售协调销售架构管理编辑人员信息"}
            Forms.Add(f)
        Next
        Forms("销售协调销售架构管理").Open()
        Dim staff As Table = Host.AddTable("销售协调销售架构管理_Table1", "", "Select * From 员工", "001_My")
        Host.AddTable("销售协调销售架构管理_Table3", "", "Select c.* From 记录 c")
        ' Loading before the events are raised makes rows 0 (张三, E001) and 1 (李四, E002) exist for
        ' the RowColEventArgs below.
        staff.DataTable.Load()

        Host.Raise(staff, "Click", New RowColEventArgs(staff, 0, "员工姓名"))
        ' 记录 holds 入职 and 转正 for E001 and 调岗 for E002, so the printed list shows which of them the
        ' click left loaded.
        Console.WriteLine("Click on 张三 loaded: " & String.Join(", ", Tables("销售协调销售架构管理_Table3").Rows.Select(Function(r) CStr(r("内容")))))
        Host.Raise(staff, "DoubleClick", New RowColEventArgs(staff, 1, "员工姓名"))
        Console.WriteLine("DoubleClick on 李四: Vars(""V编号传递1"") = " & CStr(Vars("V编号传递1")) & ", 销售协调销售架构管理编辑人员信息 opened: " & Forms("销售协调销售架构管理编辑人员信息").Opened)
    End Sub
End Module
