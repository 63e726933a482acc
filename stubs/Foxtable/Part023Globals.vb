' Stand-in for the host program's globals that part 023 calls: the same collections under Globals and
' MainFrame, the project's settings, images, random values, encryption (real, through
' System.Security.Cryptography), text formatting, bound tables for print documents, and the output window
' (a plain stand-in that keeps the lines shown).
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Foxtable

    ''' <summary>The host's globals by their other names: Globals.Tables, MainFrame.Forms ... are OO_00oOO's.</summary>
    Public NotInheritable Class Globals
        Public Shared ReadOnly Property Tables As TableCollection
            Get
                Return OO_00oOO.Tables
            End Get
        End Property

        Public Shared ReadOnly Property DataTables As DataTableCollection
            Get
                Return OO_00oOO.DataTables
            End Get
        End Property

        Public Shared ReadOnly Property Forms As FormCollection
            Get
                Return OO_00oOO.Forms
            End Get
        End Property

        Public Shared ReadOnly Property Vars As VarCollection
            Get
                Return OO_00oOO.Vars
            End Get
        End Property

        Public Shared ReadOnly Property Functions As FunctionCollection
            Get
                Return OO_00oOO.Functions
            End Get
        End Property

        Public Shared Property MainTable As Table
            Get
                Return OO_00oOO.MainTable
            End Get
            Set(ByVal value As Table)
                OO_00oOO.MainTable = value
            End Set
        End Property
    End Class

    ''' <summary>The project's settings as the host keeps them for this machine (the host's part sets them).</summary>
    Public NotInheritable Class ProjectConfig
        Public Shared ReadOnly Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Shared Function GetConfigValue(ByVal name As String, ByVal defaultValue As String) As String
            Dim v As String = Nothing
            Return If(Values.TryGetValue(name, v), v, defaultValue)
        End Function
    End Class

    ''' <summary>The host's shared library: its network helper is the global Network.</summary>
    Public NotInheritable Class ShareLibriay
        Public Shared ReadOnly Property Network As NetworkClient
            Get
                Return OO_00oOO.Network
            End Get
        End Property
    End Class

    Partial Public Class NetworkClient
        Public Sub DownloadFile(ByVal address As String, ByVal destinationFileName As String)
            DownloadFile(address, destinationFileName, "", "", False, 100000, True)
        End Sub

        ''' <summary>The address with a server the code names replaced by the one Servers points it at.</summary>
        Friend Function Map(ByVal address As String) As String
            For Each s As KeyValuePair(Of String, String) In Servers
                If address.StartsWith(s.Key, StringComparison.OrdinalIgnoreCase) Then Return s.Value & address.Substring(s.Key.Length)
            Next
            Return address
        End Function
    End Class

    ''' <summary>Random numbers and texts (Rand).</summary>
    Public Class RandomValues
        Private ReadOnly random As New Random

        ''' <summary>A whole number from min up to, not including, max.</summary>
        Public Function [Next](ByVal min As Integer, ByVal max As Integer) As Integer
            Return random.Next(min, max)
        End Function

        ''' <summary>A whole number from 0 up to, not including, max.</summary>
        Public Function [Next](ByVal max As Integer) As Integer
            Return random.Next(max)
        End Function

        ''' <summary>A text of letters and digits of the given length.</summary>
        Public Function NextString(ByVal length As Integer) As String
            Const chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789"
            Return New String(Enumerable.Range(0, length).Select(Function(i) chars(random.Next(chars.Length))).ToArray())
        End Function
    End Class

    ''' <summary>The host's output window: a plain stand-in that keeps each line shown.</summary>
    Public Class OutputWindow
        Public ReadOnly Property Lines As New List(Of String)

        Public Sub Show(ByVal text As Object)
            Lines.Add(CStr(text))
        End Sub
    End Class

    Partial Public Module OO_00oOO
        Public ReadOnly MainFrame As New Globals
        Public ReadOnly Rand As New RandomValues
        Public ReadOnly Output As New OutputWindow

        ''' <summary>An image of the project (a file name in its Images folder) or a file; Nothing when there is none.</summary>
        Public Function GetImage(ByVal file As String) As Image
            Dim path As String = If(IO.Path.IsPathRooted(file), file, IO.Path.Combine(ProjectPath, "Images", file))
            If Not IO.File.Exists(path) Then Return Nothing
            Return Image.FromStream(New MemoryStream(IO.File.ReadAllBytes(path)))
        End Function

        ''' <summary>A text with {0}, {1} ... replaced by the values.</summary>
        Public Function CExp(ByVal format As String, ByVal ParamArray values() As Object) As String
            Return String.Format(format, values)
        End Function

        ''' <summary>A table's rows as the table shows them (its filter and order), for a print document to bind.</summary>
        Public Function BindTables(ByVal name As String) As System.Data.DataView
            Dim t As Table = Tables(name)
            Return New System.Data.DataView(t.DataTable.BaseTable, t.Filter, t.Sort, System.Data.DataViewRowState.CurrentRows)
        End Function

        ''' <summary>The MD5 hash of the text (UTF-8) as 32 lower-case hex digits.</summary>
        Public Function MD5Encrypt(ByVal text As String) As String
            Using md5 As MD5 = MD5.Create()
                Return String.Concat(md5.ComputeHash(Encoding.UTF8.GetBytes(text)).Select(Function(b) b.ToString("x2")))
            End Using
        End Function

        ''' <summary>Encrypts the text with AES under the two keys (without them, the host's own); the result is Base64.</summary>
        Public Function EncryptText(ByVal text As String, Optional ByVal key1 As String = "", Optional ByVal key2 As String = "") As String
            Using aes As Aes = KeyedAes(key1, key2), encryptor As ICryptoTransform = aes.CreateEncryptor()
                Dim data() As Byte = Encoding.UTF8.GetBytes(text)
                Return Convert.ToBase64String(encryptor.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Function

        ''' <summary>The text EncryptText gave the Base64 of, under the same two keys.</summary>
        Public Function DecryptText(ByVal text As String, Optional ByVal key1 As String = "", Optional ByVal key2 As String = "") As String
            Using aes As Aes = KeyedAes(key1, key2), decryptor As ICryptoTransform = aes.CreateDecryptor()
                Dim data() As Byte = Convert.FromBase64String(text)
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Function

        ''' <summary>AES whose key is the SHA-256 of the first key and whose IV is the MD5 of the second.</summary>
        Private Function KeyedAes(ByVal key1 As String, ByVal key2 As String) As Aes
            Dim aes As Aes = Aes.Create()
            Using sha As SHA256 = SHA256.Create(), md5 As MD5 = MD5.Create()
                aes.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(key1))
                aes.IV = md5.ComputeHash(Encoding.UTF8.GetBytes(key2))
            End Using
            Return aes
        End Function
    End Module

End Namespace
