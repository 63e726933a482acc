' Stand-in for the host program's globals (module OO_00oOO): the host itself is not here.
' The application's parts import Foxtable, so bare Tables(...) and OO_00oOO.Tables(...) meet here.
Imports System.IO
Imports System.Reflection

Namespace Foxtable

    Partial Public Module OO_00oOO
        Public Tables As New TableCollection
        Public DataTables As New DataTableCollection
        Public Forms As New FormCollection
        Public Vars As New VarCollection
        Public Functions As New FunctionCollection
        Public FileSys As New FileSystem
        Public ProjectPath As String = AppDomain.CurrentDomain.BaseDirectory
        Public Connections As New ConnectionCollection
        Public SystemReady As Boolean = True
        Private _mainForm As System.Windows.Forms.Form

        ''' <summary>The host's main window.</summary>
        Public ReadOnly Property BaseMainForm As System.Windows.Forms.Form
            Get
                If _mainForm Is Nothing Then _mainForm = New System.Windows.Forms.Form
                Return _mainForm
            End Get
        End Property

        ''' <summary>The date the application was published: the time its parts were built.</summary>
        Public Function PublishDate() As Date
            Return File.GetLastWriteTime(GetType(OO_00oOO).Assembly.Location)
        End Function
    End Module

    ''' <summary>The application's shared variables: Vars("x") and Vars.Var("x") are the same value.</summary>
    Public Class VarCollection
        Private ReadOnly values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public Property Item(ByVal name As String) As Object
            Get
                Dim v As Object = Nothing
                values.TryGetValue(name, v)
                Return v
            End Get
            Set(ByVal value As Object)
                values(name) = value
            End Set
        End Property

        Public Property Var(ByVal name As String) As Object
            Get
                Return Item(name)
            End Get
            Set(ByVal value As Object)
                Item(name) = value
            End Set
        End Property

        Public Sub [Set](ByVal name As String, ByVal value As Object)
            Item(name) = value
        End Sub

        Friend Sub Clear()
            values.Clear()
        End Sub
    End Class

    ''' <summary>Calls the application's own functions: public methods of that name in the loaded parts.</summary>
    Public Class FunctionCollection
        ''' <summary>One function by its name: Functions("x").Execute(args) is Functions.Execute("x", args).</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As UserFunction
            Get
                Return New UserFunction(Me, name)
            End Get
        End Property

        Public Function Execute(ByVal name As String, ByVal ParamArray args() As Object) As Object
            Dim m As MethodInfo = Host.FindMethod(name)
            If m Is Nothing Then Throw New MissingMethodException("Functions", name)
            Return Host.Invoke(m, New Object() {args})
        End Function
    End Class

    Public Class UserFunction
        Private ReadOnly owner As FunctionCollection
        Private ReadOnly name As String

        Friend Sub New(ByVal owner As FunctionCollection, ByVal name As String)
            Me.owner = owner
            Me.name = name
        End Sub

        Public Function Execute(ByVal ParamArray args() As Object) As Object
            Return owner.Execute(name, args)
        End Function
    End Class

    Partial Public Class FileSystem
        Public Function ReadAllText(ByVal path As String, Optional ByVal encoding As Text.Encoding = Nothing) As String
            Return File.ReadAllText(path, If(encoding, Text.Encoding.UTF8))
        End Function

        Public Sub CopyFile(ByVal source As String, ByVal destination As String, Optional ByVal overwrite As Boolean = False)
            File.Copy(source, destination, overwrite)
        End Sub

        Public Function DirectoryExists(ByVal path As String) As Boolean
            Return Directory.Exists(path)
        End Function

        Public Sub CreateDirectory(ByVal path As String)
            Directory.CreateDirectory(path)
        End Sub

        Public Sub WriteAllText(ByVal path As String, ByVal text As String, ByVal append As Boolean)
            If append Then File.AppendAllText(path, text) Else File.WriteAllText(path, text)
        End Sub
    End Class

End Namespace
