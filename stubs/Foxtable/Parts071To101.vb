' Stand-in for the host program's members that parts 071-101 call: table styles and list mode,
' checked rows, row reload and unload, form controls (check lists, tabs, picture boxes), the
' process starter, file checks and downloads. The host itself is not here.
Imports System.IO

Namespace Foxtable

    Public Enum BooleanEnum
        [False] = 0
        [True] = 1
        No = 0
        Yes = 1
    End Enum

    Public Enum ImageSizeMode
        Normal
        Stretch
    End Enum

    Partial Public Module OO_00oOO
        Public Network As New NetworkClient

    End Module

    Partial Public Class DataTableCollection
        ''' <summary>Unloads a table: it and its grids leave the project until loaded again.</summary>
        Public Sub Unload(ByVal name As String)
            Dim t As DataTable = Item(name)
            items.Remove(t)
            Tables.RemoveFor(t)
        End Sub
    End Class

    Partial Public Class TableCollection
        Friend Sub RemoveFor(ByVal dt As DataTable)
            items.RemoveAll(Function(x) x.DataTable Is dt)
        End Sub
    End Class

    Partial Public Class Row
        ''' <summary>Reads the row again from its data source (by _Identify), dropping changes not saved.</summary>
        Public Sub Load(Optional ByVal async As Boolean = False)
            Dim found As DataRow = CType(BaseRow.Table.ExtendedProperties("owner"), DataTable).Reread().Find("_Identify = " & CLng(BaseRow("_Identify")))
            If found Is Nothing Then Exit Sub
            BaseRow.ItemArray = found.BaseRow.ItemArray
            BaseRow.AcceptChanges()
        End Sub
    End Class

    Partial Public Class DataTable
        ''' <summary>The table's rows as its data source holds them now, in a table of their own.</summary>
        Friend Function Reread() As DataTable
            Dim fresh As New DataTable("", dataSource, selectSql) With {.LoadFilter = LoadFilter}
            fresh.Load()
            Return fresh
        End Function
    End Class

    Public Class SortEventArgs
        Inherits TableEventArgs

        Public Sub New(ByVal table As Table)
            MyBase.New(table)
        End Sub
    End Class

    Partial Public Class FileSystem
        Public Function FileExists(ByVal path As String) As Boolean
            Return IO.File.Exists(path)
        End Function
    End Class

    ''' <summary>The host's network helper. Servers points a server address the code names at the
    ''' replacement that runs on this machine (a setting: the address itself is never called).</summary>
    Public Class NetworkClient
        Public ReadOnly Property Servers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub DownloadFile(ByVal address As String, ByVal destinationFileName As String, ByVal userName As String, ByVal password As String, ByVal showUI As Boolean, ByVal connectionTimeout As Integer, ByVal overwrite As Boolean)
            For Each s As KeyValuePair(Of String, String) In Servers
                If address.StartsWith(s.Key, StringComparison.OrdinalIgnoreCase) Then address = s.Value & address.Substring(s.Key.Length)
            Next
            If IO.File.Exists(destinationFileName) AndAlso Not overwrite Then Throw New IOException("文件已存在: " & destinationFileName)
            Directory.CreateDirectory(Path.GetDirectoryName(destinationFileName))
            Using client As New Net.WebClient
                If userName > "" Then client.Credentials = New Net.NetworkCredential(userName, password)
                client.DownloadFile(address, destinationFileName)
            End Using
        End Sub
    End Class

End Namespace

Namespace Foxtable.WinForm

    Partial Public Class Form
        ''' <summary>The form's own tables, by their full names.</summary>
        Public ReadOnly Property Tables(ByVal name As String) As Table
            Get
                Dim t As Table = OO_00oOO.Tables(name)
                If t.Form IsNot Me Then Throw New ArgumentException("表不存在: " & name)
                Return t
            End Get
        End Property
    End Class

    Partial Public Class Control
        Private _readOnly As BooleanEnum

        ''' <summary>1 or True locks the control; 0, 2 or False leaves it editable.</summary>
        Public Property [ReadOnly] As BooleanEnum
            Get
                Return _readOnly
            End Get
            Set(ByVal value As BooleanEnum)
                _readOnly = If(Math.Abs(value) = 1, BooleanEnum.True, BooleanEnum.False)
            End Set
        End Property
    End Class

    Public Class CheckedListBox
        Inherits Control
        Private ReadOnly box As New System.Windows.Forms.CheckedListBox
        Public Property SelectedIndex As Integer = -1

        Public ReadOnly Property Items As System.Windows.Forms.CheckedListBox.ObjectCollection
            Get
                Return box.Items
            End Get
        End Property

        Public Sub SetItemChecked(ByVal index As Integer, ByVal value As Boolean)
            box.SetItemChecked(index, value)
        End Sub

        Public Function GetItemChecked(ByVal index As Integer) As Boolean
            Return box.GetItemChecked(index)
        End Function
    End Class

    Public Class TabControl
        Inherits Control
        Private _selectedIndex As Integer

        ''' <summary>The selected page's index. Selecting another page raises TabPageChanging, which may keep
        ''' the page (e.Cancel), then SelectedIndexChanged.</summary>
        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get
            Set(ByVal value As Integer)
                If value = _selectedIndex Then Exit Property
                Dim e As Object = Raise("TabPageChanging", value)
                If e IsNot Nothing AndAlso CBool(e.Cancel) Then Exit Property
                _selectedIndex = value
                Raise("SelectedIndexChanged")
            End Set
        End Property
    End Class

    Public Class PictureBox
        Inherits Control
        Private _imageFile As String = ""

        Public Property SizeMode As ImageSizeMode
        Public Property Image As Image

        ''' <summary>The file the box shows: setting it loads the picture, "" clears the box.</summary>
        Public Property ImageFile As String
            Get
                Return _imageFile
            End Get
            Set(ByVal value As String)
                _imageFile = value
                _Image = If(value > "", Image.FromStream(New MemoryStream(File.ReadAllBytes(value))), Nothing)
            End Set
        End Property
    End Class

End Namespace
