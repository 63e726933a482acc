Imports System.IO
Imports Foxtable
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Does the host's part for a test: a new session, a SQLite data source, the parts loaded.</summary>
Public Module HostPart

    ''' <summary>Starts a session with 024_part and the given parts loaded and an empty SQLite file as the data source.</summary>
    Public Function Start(ByVal ParamArray parts() As String) As String
        FinalizerGate.HoldFinalizers()
        Host.Reset()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "fx" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ProjectPath = dir & Path.DirectorySeparatorChar
        Connections.Add("", Path.Combine(dir, "data.db"), ConnectionTypeEnum.Foxtable)
        Host.LoadPart("024_part")
        For Each p As String In parts
            Host.LoadPart(p)
        Next
        Return dir
    End Function

    ''' <summary>Mono frees what handlers leave undisposed (fonts, graphics) on its finalizer thread, and a native free there while
    ''' the test thread draws can meet memory already freed: glibc aborts, and Mono's crash handler hangs on the heap lock it holds.
    ''' So the finalizers run between tests, while the test thread waits for them, and a gate holds them while a test runs.</summary>
    Private Class FinalizerGate
        Private Shared ReadOnly opened As New Threading.ManualResetEvent(True)
        Private Shared ReadOnly parked As New Threading.AutoResetEvent(False)

        Shared Sub New()
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() opened.Set()
        End Sub

        Public Shared Sub HoldFinalizers()
            opened.Set()
            GC.Collect() : GC.WaitForPendingFinalizers()
            opened.Reset()
            ' The gate is made on a thread that ends, so that no stale slot of this stack keeps it from the collections.
            Dim dropper As New Threading.Thread(Sub() Call New FinalizerGate().ToString())
            dropper.Start() : dropper.Join()
            Do : GC.Collect() : Loop Until parked.WaitOne(100)
        End Sub

        Protected Overrides Sub Finalize()
            parked.Set()
            opened.WaitOne()
        End Sub
    End Class

    ''' <summary>Runs SQL on the session's data source (creating and filling the tables a test needs).</summary>
    Public Sub Exec(ByVal ParamArray statements() As String)
        For Each s As String In statements
            Call New SQLCommand With {.CommandText = s}.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>A table on the default data source, loaded, with its events in the part given.</summary>
    Public Function Grid(ByVal name As String, ByVal selectSql As String, Optional ByVal part As String = Nothing) As Table
        Dim t As Table = Host.AddTable(name, "", selectSql, part)
        t.DataTable.Load()
        Return t
    End Function

    Public Function Cell(ByVal t As Table, ByVal row As Integer, ByVal col As String) As RowColEventArgs
        Return New RowColEventArgs(t, row, col)
    End Function

    ''' <summary>The style DrawCell gives a cell.</summary>
    Public Function StyleOf(ByVal t As Table, ByVal row As Integer, ByVal col As String) As String
        Dim e As New DrawCellEventArgs(t, row, col)
        Host.Raise(t, "DrawCell", e)
        Return e.Style
    End Function
End Module
