' Plain stand-in for the host program's built-in commands (Syscmd.*): filters, sorts, subtotals,
' designers, managers, printing, import and export are the host's own work and are not rebuilt here;
' each command keeps in Host.Ran which one ran with what arguments, e.g. "Syscmd.Filter.Equal(True)".
' With them: the shell opener (Process), the table's print and tree commands, and the other host
' commands the ribbon calls, kept the same way. The row moves (Row.MoveUp/MoveDown) also move the row.
Namespace Foxtable

    ''' <summary>
    ''' Each Syscmd field holds one command-group object, so callers write
    ''' Syscmd.Group.Command(...), and each body passes its dotted name and arguments to Host.Keep;
    ''' Table's commands use the table's Name as the prefix instead. Only MoveUp and MoveDown change
    ''' state, by passing the current row and the position one step away to CurrentTable.MoveRow,
    ''' while StopRedraw, ResumeRedraw, Timers.Pause and MarkModifedCell keep nothing at all.
    ''' </summary>
    Public Enum StateFilterEnum
        [Default]
        Modified
        UnChanged
        Original
        ModifiedOriginal
        Added
    End Enum

    Public Enum TextAlignEnum
        Left
        Center
        Right
    End Enum

    Public NotInheritable Class Syscmd
        Public Shared ReadOnly Column As New ColumnCommands
        Public Shared ReadOnly Edit As New EditCommands
        Public Shared ReadOnly Filter As New FilterCommands
        Public Shared ReadOnly Project As New ProjectCommands
        Public Shared ReadOnly Row As New RowCommands
        Public Shared ReadOnly Sort As New SortCommands
        Public Shared ReadOnly Table As New TableCommands

        Public NotInheritable Class ColumnCommands
            Public Sub AddDataColumn()
                Host.Keep("Syscmd.Column.AddDataColumn")
            End Sub
            Public Sub AddExpressionColumn()
                Host.Keep("Syscmd.Column.AddExpressionColumn")
            End Sub
            Public Sub ChangeTextAlign(ByVal align As TextAlignEnum)
                Host.Keep("Syscmd.Column.ChangeTextAlign", align)
            End Sub
            Public Sub DataToExp()
                Host.Keep("Syscmd.Column.DataToExp")
            End Sub
            Public Sub Delete()
                Host.Keep("Syscmd.Column.Delete")
            End Sub
            Public Sub EditExpression()
                Host.Keep("Syscmd.Column.EditExpression")
            End Sub
            Public Sub ExpToData()
                Host.Keep("Syscmd.Column.ExpToData")
            End Sub
            Public Sub Freeze()
                Host.Keep("Syscmd.Column.Freeze")
            End Sub
            Public Sub Hide()
                Host.Keep("Syscmd.Column.Hide")
            End Sub
            Public Sub InsertDataColumn()
                Host.Keep("Syscmd.Column.InsertDataColumn")
            End Sub
            Public Sub InsertExpressionColumn()
                Host.Keep("Syscmd.Column.InsertExpressionColumn")
            End Sub
            Public Sub Lock()
                Host.Keep("Syscmd.Column.Lock")
            End Sub
            Public Sub Modify()
                Host.Keep("Syscmd.Column.Modify")
            End Sub
            Public Sub ModifyProperty()
                Host.Keep("Syscmd.Column.ModifyProperty")
            End Sub
            Public Sub MoveLeft()
                Host.Keep("Syscmd.Column.MoveLeft")
            End Sub
            Public Sub MoveRight()
                Host.Keep("Syscmd.Column.MoveRight")
            End Sub
            Public Sub UnFreeze()
                Host.Keep("Syscmd.Column.UnFreeze")
            End Sub
            Public Sub UnHide()
                Host.Keep("Syscmd.Column.UnHide")
            End Sub
            Public Sub UnLock()
                Host.Keep("Syscmd.Column.UnLock")
            End Sub
            Public Sub Width()
                Host.Keep("Syscmd.Column.Width")
            End Sub
        End Class

        Public NotInheritable Class EditCommands
            Public Sub ClearZero()
                Host.Keep("Syscmd.Edit.ClearZero")
            End Sub
            Public Sub Copy()
                Host.Keep("Syscmd.Edit.Copy")
            End Sub
            Public Sub Cut()
                Host.Keep("Syscmd.Edit.Cut")
            End Sub
            Public Sub Delete()
                Host.Keep("Syscmd.Edit.Delete")
            End Sub
            Public Sub Find()
                Host.Keep("Syscmd.Edit.Find")
            End Sub
            Public Sub Paste()
                Host.Keep("Syscmd.Edit.Paste")
            End Sub
            Public Sub Redo()
                Host.Keep("Syscmd.Edit.Redo")
            End Sub
            Public Sub Reject()
                Host.Keep("Syscmd.Edit.Reject")
            End Sub
            Public Sub RepeatFill()
                Host.Keep("Syscmd.Edit.RepeatFill")
            End Sub
            Public Sub Replace()
                Host.Keep("Syscmd.Edit.Replace")
            End Sub
            Public Sub SerialFill()
                Host.Keep("Syscmd.Edit.SerialFill")
            End Sub
            Public Sub Symbol()
                Host.Keep("Syscmd.Edit.Symbol")
            End Sub
            Public Sub Undo()
                Host.Keep("Syscmd.Edit.Undo")
            End Sub
        End Class

        Public NotInheritable Class FilterCommands
            Public Sub Advanced()
                Host.Keep("Syscmd.Filter.Advanced")
            End Sub
            Public Sub Between()
                Host.Keep("Syscmd.Filter.Between")
            End Sub
            Public Sub Contains()
                Host.Keep("Syscmd.Filter.Contains")
            End Sub
            Public Sub EndsWith()
                Host.Keep("Syscmd.Filter.EndsWith")
            End Sub
            Public Sub Equal(ByVal value As Boolean)
                Host.Keep("Syscmd.Filter.Equal", value)
            End Sub
            Public Sub Expression()
                Host.Keep("Syscmd.Filter.Expression")
            End Sub
            Public Sub FilterBoolean(ByVal value As Boolean)
                Host.Keep("Syscmd.Filter.FilterBoolean", value)
            End Sub
            Public Sub FilterByMonth(ByVal month As Integer)
                Host.Keep("Syscmd.Filter.FilterByMonth", month)
            End Sub
            Public Sub FilterByQuarter(ByVal quarter As Integer)
                Host.Keep("Syscmd.Filter.FilterByQuarter", quarter)
            End Sub
            Public Sub HideSameValues()
                Host.Keep("Syscmd.Filter.HideSameValues")
            End Sub
            Public Sub LessThan(ByVal value As Boolean)
                Host.Keep("Syscmd.Filter.LessThan", value)
            End Sub
            Public Sub [Like]()
                Host.Keep("Syscmd.Filter.Like")
            End Sub
            Public Sub LockStatusFilter(ByVal value As Boolean)
                Host.Keep("Syscmd.Filter.LockStatusFilter", value)
            End Sub
            Public Sub MoreThan(ByVal value As Boolean)
                Host.Keep("Syscmd.Filter.MoreThan", value)
            End Sub
            Public Sub NotBetween()
                Host.Keep("Syscmd.Filter.NotBetween")
            End Sub
            Public Sub NotContains()
                Host.Keep("Syscmd.Filter.NotContains")
            End Sub
            Public Sub NotEndsWith()
                Host.Keep("Syscmd.Filter.NotEndsWith")
            End Sub
            Public Sub NotLessThan(ByVal value As Boolean)
                Host.Keep("Syscmd.Filter.NotLessThan", value)
            End Sub
            Public Sub NotLike()
                Host.Keep("Syscmd.Filter.NotLike")
            End Sub
            Public Sub NotMoreThan(ByVal value As Boolean)
                Host.Keep("Syscmd.Filter.NotMoreThan", value)
            End Sub
            Public Sub NotNull()
                Host.Keep("Syscmd.Filter.NotNull")
            End Sub
            Public Sub NotStartsWith()
                Host.Keep("Syscmd.Filter.NotStartsWith")
            End Sub
            Public Sub Null()
                Host.Keep("Syscmd.Filter.Null")
            End Sub
            Public Sub RelationFilter()
                Host.Keep("Syscmd.Filter.RelationFilter")
            End Sub
            Public Sub SameDay()
                Host.Keep("Syscmd.Filter.SameDay")
            End Sub
            Public Sub SameHour()
                Host.Keep("Syscmd.Filter.SameHour")
            End Sub
            Public Sub SameMinute()
                Host.Keep("Syscmd.Filter.SameMinute")
            End Sub
            Public Sub SameMonth()
                Host.Keep("Syscmd.Filter.SameMonth")
            End Sub
            Public Sub SameQuarter()
                Host.Keep("Syscmd.Filter.SameQuarter")
            End Sub
            Public Sub SameWeek()
                Host.Keep("Syscmd.Filter.SameWeek")
            End Sub
            Public Sub SameYear()
                Host.Keep("Syscmd.Filter.SameYear")
            End Sub
            Public Sub ShowRedundantValues()
                Host.Keep("Syscmd.Filter.ShowRedundantValues")
            End Sub
            Public Sub ShowSameValues()
                Host.Keep("Syscmd.Filter.ShowSameValues")
            End Sub
            Public Sub ShowUnqiueValues()
                Host.Keep("Syscmd.Filter.ShowUnqiueValues")
            End Sub
            Public Sub StartsWith()
                Host.Keep("Syscmd.Filter.StartsWith")
            End Sub
            Public Sub StateFilter(ByVal filter As StateFilterEnum)
                Host.Keep("Syscmd.Filter.StateFilter", filter)
            End Sub
            Public Sub UnFilter()
                Host.Keep("Syscmd.Filter.UnFilter")
            End Sub
            Public Sub Unequal(ByVal value As Boolean)
                Host.Keep("Syscmd.Filter.Unequal", value)
            End Sub
            Public Sub Values()
                Host.Keep("Syscmd.Filter.Values")
            End Sub
        End Class

        Public NotInheritable Class ProjectCommands
            Public Sub Backup(ByVal path As String, ByVal value As Boolean)
                Host.Keep("Syscmd.Project.Backup", path, value)
            End Sub
            Public Sub BarCode()
                Host.Keep("Syscmd.Project.BarCode")
            End Sub
            Public Sub CommandWindow()
                Host.Keep("Syscmd.Project.CommandWindow")
            End Sub
            Public Sub Compact(ByVal value As Boolean)
                Host.Keep("Syscmd.Project.Compact", value)
            End Sub
            Public Sub Create()
                Host.Keep("Syscmd.Project.Create")
            End Sub
            Public Sub DesignRibbonMenu()
                Host.Keep("Syscmd.Project.DesignRibbonMenu")
            End Sub
            Public Sub EditMyTimers()
                Host.Keep("Syscmd.Project.EditMyTimers")
            End Sub
            Public Sub EditTree()
                Host.Keep("Syscmd.Project.EditTree")
            End Sub
            Public Sub ExcelVBCode()
                Host.Keep("Syscmd.Project.ExcelVBCode")
            End Sub
            Public Sub ExecuteSQL()
                Host.Keep("Syscmd.Project.ExecuteSQL")
            End Sub
            Public Sub [Exit]()
                Host.Keep("Syscmd.Project.Exit")
            End Sub
            Public Sub ExportToExcel()
                Host.Keep("Syscmd.Project.ExportToExcel")
            End Sub
            Public Sub FormDesigner()
                Host.Keep("Syscmd.Project.FormDesigner")
            End Sub
            Public Sub FunctionManager()
                Host.Keep("Syscmd.Project.FunctionManager")
            End Sub
            Public Sub Import()
                Host.Keep("Syscmd.Project.Import")
            End Sub
            Public Sub ImportFromText()
                Host.Keep("Syscmd.Project.ImportFromText")
            End Sub
            Public Sub ImportFromXML()
                Host.Keep("Syscmd.Project.ImportFromXML")
            End Sub
            Public Sub Initialize()
                Host.Keep("Syscmd.Project.Initialize")
            End Sub
            Public Sub Load()
                Host.Keep("Syscmd.Project.Load")
            End Sub
            Public Sub ModiProjectInfo()
                Host.Keep("Syscmd.Project.ModiProjectInfo")
            End Sub
            Public Sub ModifyOuterDataSource()
                Host.Keep("Syscmd.Project.ModifyOuterDataSource")
            End Sub
            Public Sub ModifyProperty()
                Host.Keep("Syscmd.Project.ModifyProperty")
            End Sub
            Public Sub NewExcelTemplate()
                Host.Keep("Syscmd.Project.NewExcelTemplate")
            End Sub
            Public Sub NewWordTemplate()
                Host.Keep("Syscmd.Project.NewWordTemplate")
            End Sub
            Public Sub Open()
                Host.Keep("Syscmd.Project.Open")
            End Sub
            Public Sub OpenCaseStudy()
                Host.Keep("Syscmd.Project.OpenCaseStudy")
            End Sub
            Public Sub OpenExcelTemplate()
                Host.Keep("Syscmd.Project.OpenExcelTemplate")
            End Sub
            Public Sub OpenWordTemplate()
                Host.Keep("Syscmd.Project.OpenWordTemplate")
            End Sub
            Public Sub PublishProject()
                Host.Keep("Syscmd.Project.PublishProject")
            End Sub
            Public Sub QuickExport()
                Host.Keep("Syscmd.Project.QuickExport")
            End Sub
            Public Sub QuickImport()
                Host.Keep("Syscmd.Project.QuickImport")
            End Sub
            Public Sub Redirect()
                Host.Keep("Syscmd.Project.Redirect")
            End Sub
            Public Sub Refrence()
                Host.Keep("Syscmd.Project.Refrence")
            End Sub
            Public Sub Save()
                Host.Keep("Syscmd.Project.Save")
            End Sub
            Public Sub SaveAs()
                Host.Keep("Syscmd.Project.SaveAs")
            End Sub
            Public Sub SetDeviceWatcher()
                Host.Keep("Syscmd.Project.SetDeviceWatcher")
            End Sub
            Public Sub SetFileWatcher()
                Host.Keep("Syscmd.Project.SetFileWatcher")
            End Sub
            Public Sub SetUKey()
                Host.Keep("Syscmd.Project.SetUKey")
            End Sub
            Public Sub SwitchUser()
                Host.Keep("Syscmd.Project.SwitchUser")
            End Sub
            Public Sub ToAccess()
                Host.Keep("Syscmd.Project.ToAccess")
            End Sub
            Public Sub Update(ByVal value1 As Boolean, ByVal value2 As Boolean)
                Host.Keep("Syscmd.Project.Update", value1, value2)
            End Sub
            ''' <summary>Looks for a newer version; the update server is not here, so there is none (False).</summary>
            Public Function Update() As Boolean
                Host.Keep("Syscmd.Project.Update")
                Return False
            End Function
            Public Sub Users()
                Host.Keep("Syscmd.Project.Users")
            End Sub
            Public Sub VBCode()
                Host.Keep("Syscmd.Project.VBCode")
            End Sub
            Public Sub Variable()
                Host.Keep("Syscmd.Project.Variable")
            End Sub
            Public Sub Version()
                Host.Keep("Syscmd.Project.Version")
            End Sub
            Public Sub ViewCode()
                Host.Keep("Syscmd.Project.ViewCode")
            End Sub
            Public Sub ViewStructure()
                Host.Keep("Syscmd.Project.ViewStructure")
            End Sub
        End Class

        Public NotInheritable Class RowCommands
            Public Sub AddNew()
                Host.Keep("Syscmd.Row.AddNew")
            End Sub
            Public Sub AddNews(ByVal count As Integer)
                Host.Keep("Syscmd.Row.AddNews", count)
            End Sub
            Public Sub Clone()
                Host.Keep("Syscmd.Row.Clone")
            End Sub
            Public Sub Delete()
                Host.Keep("Syscmd.Row.Delete")
            End Sub
            Public Sub Height()
                Host.Keep("Syscmd.Row.Height")
            End Sub
            Public Sub HideSelectedRows()
                Host.Keep("Syscmd.Row.HideSelectedRows")
            End Sub
            Public Sub HideUnSelectedRows()
                Host.Keep("Syscmd.Row.HideUnSelectedRows")
            End Sub
            Public Sub Insert()
                Host.Keep("Syscmd.Row.Insert")
            End Sub
            Public Sub Load()
                Host.Keep("Syscmd.Row.Load")
            End Sub
            Public Sub Lock()
                Host.Keep("Syscmd.Row.Lock")
            End Sub
            ''' <summary>Moves the current row of the table in front one place down (MoveUp: up), as Row.Move does.</summary>
            Public Sub MoveDown()
                Host.Keep("Syscmd.Row.MoveDown")
                CurrentTable.MoveRow(CurrentTable.Current, CurrentTable.Position + 1)
            End Sub
            Public Sub MoveUp()
                Host.Keep("Syscmd.Row.MoveUp")
                CurrentTable.MoveRow(CurrentTable.Current, CurrentTable.Position - 1)
            End Sub
            Public Sub Refresh()
                Host.Keep("Syscmd.Row.Refresh")
            End Sub
            Public Sub UnLock()
                Host.Keep("Syscmd.Row.UnLock")
            End Sub
        End Class

        Public NotInheritable Class SortCommands
            Public Sub Ascending()
                Host.Keep("Syscmd.Sort.Ascending")
            End Sub
            Public Sub Descending()
                Host.Keep("Syscmd.Sort.Descending")
            End Sub
            Public Sub UnSort()
                Host.Keep("Syscmd.Sort.UnSort")
            End Sub
        End Class

        Public NotInheritable Class TableCommands
            Public Sub AddDataTable()
                Host.Keep("Syscmd.Table.AddDataTable")
            End Sub
            Public Sub AddTemporaryTable()
                Host.Keep("Syscmd.Table.AddTemporaryTable")
            End Sub
            Public Sub BuildCrossTable()
                Host.Keep("Syscmd.Table.BuildCrossTable")
            End Sub
            Public Sub BuildGroupTable()
                Host.Keep("Syscmd.Table.BuildGroupTable")
            End Sub
            Public Sub ChangeFont()
                Host.Keep("Syscmd.Table.ChangeFont")
            End Sub
            Public Sub CodeReportManager()
                Host.Keep("Syscmd.Table.CodeReportManager")
            End Sub
            Public Sub Copy()
                Host.Keep("Syscmd.Table.Copy")
            End Sub
            Public Sub Delete()
                Host.Keep("Syscmd.Table.Delete")
            End Sub
            Public Sub DockSetting()
                Host.Keep("Syscmd.Table.DockSetting")
            End Sub
            Public Sub ExcelReportManager()
                Host.Keep("Syscmd.Table.ExcelReportManager")
            End Sub
            Public Sub ExportToText()
                Host.Keep("Syscmd.Table.ExportToText")
            End Sub
            Public Sub ExportToXML()
                Host.Keep("Syscmd.Table.ExportToXML")
            End Sub
            Public Sub Load()
                Host.Keep("Syscmd.Table.Load")
            End Sub
            Public Sub Merge()
                Host.Keep("Syscmd.Table.Merge")
            End Sub
            Public Sub MergeFromText()
                Host.Keep("Syscmd.Table.MergeFromText")
            End Sub
            Public Sub MergeFromXML()
                Host.Keep("Syscmd.Table.MergeFromXML")
            End Sub
            Public Sub ModiStructure()
                Host.Keep("Syscmd.Table.ModiStructure")
            End Sub
            Public Sub ModifyDataRelation()
                Host.Keep("Syscmd.Table.ModifyDataRelation")
            End Sub
            Public Sub ModifyLookAndFeel()
                Host.Keep("Syscmd.Table.ModifyLookAndFeel")
            End Sub
            Public Sub ModifyProperty()
                Host.Keep("Syscmd.Table.ModifyProperty")
            End Sub
            Public Sub ModifyUserCellStyle()
                Host.Keep("Syscmd.Table.ModifyUserCellStyle")
            End Sub
            Public Sub MoveLeft()
                Host.Keep("Syscmd.Table.MoveLeft")
            End Sub
            Public Sub MoveRight()
                Host.Keep("Syscmd.Table.MoveRight")
            End Sub
            Public Sub NewCrossTable()
                Host.Keep("Syscmd.Table.NewCrossTable")
            End Sub
            Public Sub NewGroupTable()
                Host.Keep("Syscmd.Table.NewGroupTable")
            End Sub
            Public Sub NewSubtotalMode()
                Host.Keep("Syscmd.Table.NewSubtotalMode")
            End Sub
            Public Sub OuterTableManager()
                Host.Keep("Syscmd.Table.OuterTableManager")
            End Sub
            Public Sub QueryManager()
                Host.Keep("Syscmd.Table.QueryManager")
            End Sub
            Public Sub QuickMerge()
                Host.Keep("Syscmd.Table.QuickMerge")
            End Sub
            Public Sub ReSubtotal()
                Host.Keep("Syscmd.Table.ReSubtotal")
            End Sub
            Public Sub RebuildCrossTable()
                Host.Keep("Syscmd.Table.RebuildCrossTable")
            End Sub
            Public Sub RebuildGroupTable()
                Host.Keep("Syscmd.Table.RebuildGroupTable")
            End Sub
            Public Sub Recyle()
                Host.Keep("Syscmd.Table.Recyle")
            End Sub
            Public Sub Rename()
                Host.Keep("Syscmd.Table.Rename")
            End Sub
            Public Sub SaveTableView()
                Host.Keep("Syscmd.Table.SaveTableView")
            End Sub
            Public Sub SetFunctionColumn()
                Host.Keep("Syscmd.Table.SetFunctionColumn")
            End Sub
            Public Sub SetGrandTotal()
                Host.Keep("Syscmd.Table.SetGrandTotal")
            End Sub
            Public Sub SetMergeMode()
                Host.Keep("Syscmd.Table.SetMergeMode")
            End Sub
            Public Sub SetSubtotalMode()
                Host.Keep("Syscmd.Table.SetSubtotalMode")
            End Sub
            Public Sub TableViewManager()
                Host.Keep("Syscmd.Table.TableViewManager")
            End Sub
            Public Sub ToggleGrandTotal()
                Host.Keep("Syscmd.Table.ToggleGrandTotal")
            End Sub
            Public Sub ToggleMergeMode()
                Host.Keep("Syscmd.Table.ToggleMergeMode")
            End Sub
            Public Sub ToggleSortAndFilter()
                Host.Keep("Syscmd.Table.ToggleSortAndFilter")
            End Sub
            Public Sub ToggleSubtotalMode()
                Host.Keep("Syscmd.Table.ToggleSubtotalMode")
            End Sub
            Public Sub WordReportManager()
                Host.Keep("Syscmd.Table.WordReportManager")
            End Sub
        End Class
    End Class

    ''' <summary>The host's shell opener: starts a program, opens a file or folder, or a web address in the
    ''' browser. The stand-in opens nothing and keeps what it was asked to open.</summary>
    Public Class Process
        Public Property File As String

        Public Sub Start()
            Host.Keep("Process.Start", File)
        End Sub
    End Class

    Public Class Timers
        Public Property Pause As Boolean
    End Class

    Partial Public Module OO_00oOO
        Public MyTimers As New Timers
        Public Property MarkModifedCell As Boolean

        Public Sub ShowHelpWindow()
            Host.Keep("ShowHelpWindow")
        End Sub

        Public Sub CreateBlankAccessFile()
            Host.Keep("CreateBlankAccessFile")
        End Sub
    End Module

    Partial Public Class Table
        Public Sub Print(ByVal preview As Boolean, ByVal value As Boolean)
            Host.Keep(Name & ".Print", preview, value)
        End Sub

        Public Sub DirectPrint(ByVal preview As Boolean, ByVal value As Boolean)
            Host.Keep(Name & ".DirectPrint", preview, value)
        End Sub

        Public Sub PrintSetting()
            Host.Keep(Name & ".PrintSetting")
        End Sub

        Public Sub BuildChart()
            Host.Keep(Name & ".BuildChart")
        End Sub

        Public Sub SetLoadTree()
            Host.Keep(Name & ".SetLoadTree")
        End Sub

        Public Sub OpenLoadTree()
            Host.Keep(Name & ".OpenLoadTree")
        End Sub

        Public Sub SetFilterTree()
            Host.Keep(Name & ".SetFilterTree")
        End Sub

        Public Sub OpenFilterTree()
            Host.Keep(Name & ".OpenFilterTree")
        End Sub

        ''' <summary>Redraws the grid.</summary>
        Public Sub Refresh()
            ' The call is only kept here and no grid is repainted, unlike the host, where Refresh
            ' redraws the table's grid.
            Host.Keep(Name & ".Refresh")
        End Sub

        ''' <summary>
        ''' The body is empty and, unlike the commands above, is not kept in Host.Ran; in the host,
        ''' drawing of the grid stops until ResumeRedraw is called.
        ''' </summary>
        Public Sub StopRedraw()
        End Sub

        ''' <summary>
        ''' The body is empty and is not kept either, where the host starts drawing the grid again
        ''' and repaints it.
        ''' </summary>
        Public Sub ResumeRedraw()
        End Sub
    End Class

End Namespace
