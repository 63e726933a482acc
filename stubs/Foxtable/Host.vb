' Stand-in for the host program's loader and event dispatcher: the host itself is not here.
' It loads the application's parts, opens their data sources and calls their UserCode handlers.
Imports System.IO
Imports System.Reflection

Namespace Foxtable

    Public NotInheritable Class Host
        Private Shared ReadOnly parts As New List(Of Assembly)

        ''' <summary>Loads a part's assembly (by its assembly name, e.g. "001_My") so its handlers can run.</summary>
        Public Shared Function LoadPart(ByVal name As String) As Assembly
            Dim asm As Assembly = parts.Find(Function(a) a.GetName().Name = name)
            If asm Is Nothing Then
                asm = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name & ".dll"))
                parts.Add(asm)
            End If
            Return asm
        End Function

        ''' <summary>Forgets tables, forms and variables, as a new session of the host.</summary>
        Public Shared Sub Reset()
            Tables.Clear()
            DataTables.Clear()
            Forms.Clear()
            Vars.Clear()
        End Sub


        ''' <summary>Adds a table as the designer would: a DataTable over a SELECT on a data source and a Table over it.
        ''' A table whose name starts with a form's name and "_" belongs to that form. It has the SELECT's columns at once,
        ''' and no rows until it is loaded.</summary>
        Public Shared Function AddTable(ByVal name As String, ByVal dataSource As String, ByVal selectSql As String, Optional ByVal part As String = Nothing) As Table
            Dim dt As New DataTable(name, dataSource, selectSql)
            dt.Fill(selectSql)
            dt.BaseTable.Clear()
            DataTables.Add(dt)
            Dim t As Table = AddTable(name, dt, part)
            dt.Part = t.Part
            Return t
        End Function

        ''' <summary>Adds a form table bound to a table already there, as the designer does: both show the same rows.</summary>
        Public Shared Function AddTable(ByVal name As String, ByVal dataTable As DataTable, Optional ByVal part As String = Nothing) As Table
            Dim t As New Table(name, dataTable)
            Tables.Add(t)
            For Each f As WinForm.Form In Forms
                If name.StartsWith(f.Name & "_") Then t.Form = f
            Next
            If part IsNot Nothing Then t.Part = LoadPart(part)
            t.MoveFirst()
            Return t
        End Function

        ''' <summary>Raises one of a table's events (DoubleClick, Click, DrawCell ...) with the args the host builds.</summary>
        Public Shared Sub Raise(ByVal table As Table, ByVal eventName As String, ByVal e As Object)
            Raise(table.Part, eventName, e)
        End Sub

        ''' <summary>Calls a table's event handler by its name in the table's part, as the host raises it.</summary>
        Public Shared Sub Raise(ByVal part As Assembly, ByVal eventName As String, ByVal e As Object)
            If part Is Nothing Then Exit Sub
            Dim code As Type = part.GetType("UserCode")
            Dim m As MethodInfo = If(code Is Nothing, Nothing, code.GetMethod(eventName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static))
            If m IsNot Nothing Then Invoke(m, New Object() {e})
        End Sub

        Friend Shared Function FindMethod(ByVal name As String) As MethodInfo
            For Each asm As Assembly In parts
                For Each t As Type In asm.GetTypes()
                    Dim m As MethodInfo = t.GetMethod(name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
                    If m IsNot Nothing Then Return m
                Next
            Next
            Return Nothing
        End Function

        Friend Shared Function Invoke(ByVal m As MethodInfo, ByVal args() As Object) As Object
            Try
                Return m.Invoke(Nothing, args)
            Catch ex As TargetInvocationException
                Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                Return Nothing
            End Try
        End Function
    End Class

End Namespace
