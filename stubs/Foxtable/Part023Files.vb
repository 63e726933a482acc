' Stand-in for the host program's file and transfer helpers that part 023 calls: file facts (FileInfo), zip
' archives (ZipFile, through System.IO.Compression), an HTTP client and an FTP client. Both clients do the
' real transfer; Network.Servers (a setting) points a server the code names at the replacement on this
' machine (for FTP, stubs/FtpServer), so no run calls the address the code names. The FTP client's file manager window is a plain
' stand-in that records that it was opened.
Imports System.IO
Imports System.IO.Compression
Imports System.Net

Namespace Foxtable

    Public Class FileInfo
        Private ReadOnly info As IO.FileInfo

        Public Sub New(ByVal file As String)
            info = New IO.FileInfo(file)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return info.Name
            End Get
        End Property

        Public ReadOnly Property Length As Long
            Get
                Return info.Length
            End Get
        End Property

        Public ReadOnly Property Extension As String
            Get
                Return info.Extension
            End Get
        End Property
    End Class

    Public Class ZipFile
        Private archive As ZipArchive

        Public Sub Open(ByVal file As String)
            archive = New ZipArchive(New FileStream(file, FileMode.Open, FileAccess.Read), ZipArchiveMode.Read)
        End Sub

        ''' <summary>The names of the files in the archive, with their folders.</summary>
        Public ReadOnly Property Files As List(Of String)
            Get
                Return archive.Entries.Where(Function(e) e.Name <> "").Select(Function(e) e.FullName).ToList()
            End Get
        End Property

        ''' <summary>Writes one file of the archive to a file on disk, replacing it.</summary>
        Public Sub Extract(ByVal name As String, ByVal file As String)
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)))
            Using source As Stream = archive.GetEntry(name).Open(), target As New FileStream(file, FileMode.Create, FileAccess.Write)
                source.CopyTo(target)
            End Using
        End Sub

        Public Sub Close()
            archive.Dispose()
        End Sub
    End Class

    ''' <summary>Sends a request and returns the answer's text: a POST of Content when it is set, else a GET.</summary>
    Public Class HttpClient
        Public Property Url As String
        Public Property Content As String = ""
        Public Property ContentType As String = ""
        ''' <summary>Seconds to wait for the answer.</summary>
        Public Property Timeout As Integer = 100
        Public ReadOnly Property Headers As New WebHeaderCollection

        Public Sub New(ByVal url As String)
            Me.Url = url
        End Sub

        Public Function GetData() As String
            Dim request As HttpWebRequest = CType(WebRequest.Create(Network.Map(Url)), HttpWebRequest)
            request.Timeout = Timeout * 1000
            request.Headers.Add(Headers)
            If Content <> "" Then
                request.Method = "POST"
                If ContentType <> "" Then request.ContentType = ContentType
                Dim body() As Byte = Text.Encoding.UTF8.GetBytes(Content)
                Using stream As Stream = request.GetRequestStream()
                    stream.Write(body, 0, body.Length)
                End Using
            End If
            Using response As WebResponse = request.GetResponse(), reader As New StreamReader(response.GetResponseStream(), Text.Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Function
    End Class

    ''' <summary>The host's FTP client: folders and files under RootDir on the server. What the file manager
    ''' window lets the user do (the *Enabled flags) is kept for it.</summary>
    Public Class FTPClient
        Public Property Host As String = ""
        Public Property Port As Integer = 21
        Public Property Account As String = ""
        Public Property Password As String = ""
        Public Property RootDir As String = "/"
        Public Property UTF8 As Boolean
        Public Property RenameEnabled As Boolean = True
        Public Property UploadEnabled As Boolean = True
        Public Property DownloadEnabled As Boolean = True
        Public Property DeleteEnabled As Boolean = True
        Public Property MakerDirEnabled As Boolean = True
        Public Property OpenFileEnabled As Boolean = True
        Public ReadOnly Property Connected As Boolean

        ''' <summary>The server address of a path: from the root for "/x" or "\x", else under RootDir.</summary>
        Private Function Address(ByVal path As String) As String
            path = path.Replace("\", "/")
            If Not path.StartsWith("/") Then path = RootDir.Replace("\", "/").TrimEnd("/"c) & "/" & path
            Return Network.Map("ftp://" & Host & ":" & Port) & If(path.StartsWith("/"), "", "/") & path
        End Function

        ''' <summary>Runs one command on a path; False when the server refuses it or can't be reached.</summary>
        Private Function Run(ByVal path As String, ByVal method As String, Optional ByVal upload As String = Nothing) As Boolean
            Dim request As FtpWebRequest = CType(WebRequest.Create(Address(path)), FtpWebRequest)
            request.Method = method
            request.Credentials = New NetworkCredential(Account, Password)
            Try
                If upload IsNot Nothing Then
                    Using target As Stream = request.GetRequestStream(), source As New FileStream(upload, FileMode.Open, FileAccess.Read)
                        source.CopyTo(target)
                    End Using
                End If
                request.GetResponse().Close()
                Return True
            Catch ex As WebException
                Return False
            End Try
        End Function

        Public Function Connect() As Boolean
            _Connected = Run(RootDir, WebRequestMethods.Ftp.ListDirectory)
            Return _Connected
        End Function

        ''' <summary>Plain stand-in of the host's FTP file manager window: records that it was opened and on which folder.</summary>
        Public Sub OpenManager()
            Foxtable.Host.Keep("FTPClient.OpenManager", Host, Port, RootDir)
        End Sub

        Public Function DirExists(ByVal dir As String) As Boolean
            Return Run(dir.TrimEnd("/"c, "\"c) & "/", WebRequestMethods.Ftp.ListDirectory)
        End Function

        Public Function FileExists(ByVal file As String) As Boolean
            Return Run(file, WebRequestMethods.Ftp.GetFileSize)
        End Function

        ''' <summary>Makes the folder; True also when it is there already.</summary>
        Public Function MakeDir(ByVal dir As String) As Boolean
            Return Run(dir, WebRequestMethods.Ftp.MakeDirectory) OrElse DirExists(dir)
        End Function

        Public Function Delete(ByVal file As String) As Boolean
            Return Run(file, WebRequestMethods.Ftp.DeleteFile)
        End Function

        ''' <summary>Uploads a local file into RootDir under its own name.</summary>
        Public Function Upload(ByVal file As String) As Boolean
            Return Run(Path.GetFileName(file), WebRequestMethods.Ftp.UploadFile, file)
        End Function
    End Class

End Namespace
