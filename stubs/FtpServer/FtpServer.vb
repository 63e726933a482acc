' Small local replacement of the FTP servers the application's FTP client (the host's FTPClient) uses, which
' can't be had: an FTP server on 127.0.0.1 (passive mode) over the files of a local folder. It takes one
' account and password, and lists, makes folders, stores, sends, sizes and deletes files.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class FtpServer
    Implements IDisposable
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly folder As String
    Private ReadOnly account As String
    Private ReadOnly password As String

    ''' <summary>The address the server answers on, e.g. ftp://127.0.0.1:2121 (no trailing /).</summary>
    Public ReadOnly Property Address As String

    ''' <summary>Starts serving the folder on a free port of 127.0.0.1 to the one account.</summary>
    Public Sub New(ByVal folder As String, ByVal account As String, ByVal password As String)
        Me.folder = Path.GetFullPath(folder)
        Me.account = account
        Me.password = password
        listener.Start()
        Address = "ftp://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.BeginAcceptTcpClient(AddressOf Accept, Nothing)
    End Sub

    Private Sub Accept(ByVal result As IAsyncResult)
        Dim client As TcpClient
        Try
            client = listener.EndAcceptTcpClient(result)
        Catch ex As Exception
            Exit Sub
        End Try
        listener.BeginAcceptTcpClient(AddressOf Accept, Nothing)
        Threading.Tasks.Task.Run(Sub() Serve(client))
    End Sub

    ''' <summary>One session: commands in, replies out, files over a passive data connection.</summary>
    Private Sub Serve(ByVal client As TcpClient)
        Using stream As NetworkStream = client.GetStream(),
              reader As New StreamReader(stream, New UTF8Encoding(False)), writer As New StreamWriter(stream, New UTF8Encoding(False))
            writer.NewLine = vbCrLf
            writer.AutoFlush = True
            writer.WriteLine("220 ready")
            Dim user As String = Nothing, signedIn As Boolean = False, cwd As String = "/"
            Dim data As TcpListener = Nothing
            Do
                Dim line As String = reader.ReadLine()
                If line Is Nothing Then Exit Do
                Dim space As Integer = line.IndexOf(" "c)
                Dim command As String = If(space < 0, line, line.Substring(0, space)).ToUpperInvariant()
                Dim arg As String = If(space < 0, "", line.Substring(space + 1))
                If Not signedIn AndAlso command <> "USER" AndAlso command <> "PASS" AndAlso command <> "QUIT" Then
                    writer.WriteLine("530 not logged in")
                    Continue Do
                End If
                Dim local As String = Resolve(cwd, arg)
                Select Case command
                    Case "USER"
                        user = arg
                        writer.WriteLine("331 password")
                    Case "PASS"
                        signedIn = user = account AndAlso arg = password
                        writer.WriteLine(If(signedIn, "230 logged in", "530 wrong account or password"))
                    Case "SYST" : writer.WriteLine("215 UNIX Type: L8")
                    Case "TYPE", "OPTS", "NOOP", "MODE", "STRU" : writer.WriteLine("200 ok")
                    Case "PWD" : writer.WriteLine("257 """ & cwd & """")
                    Case "CWD", "CDUP"
                        If command = "CDUP" Then local = Resolve(cwd, "..")
                        If local IsNot Nothing AndAlso Directory.Exists(local) Then
                            cwd = "/" & local.Substring(folder.Length).Replace("\", "/").Trim("/"c)
                            writer.WriteLine("250 ok")
                        Else
                            writer.WriteLine("550 no such folder")
                        End If
                    Case "PASV", "EPSV"
                        data?.Stop()
                        data = New TcpListener(IPAddress.Loopback, 0)
                        data.Start()
                        Dim port As Integer = CType(data.LocalEndpoint, IPEndPoint).Port
                        writer.WriteLine(If(command = "PASV", "227 passive (127,0,0,1," & (port \ 256) & "," & (port Mod 256) & ")", "229 passive (|||" & port & "|)"))
                    Case "LIST", "NLST"
                        If arg.StartsWith("-") Then local = Resolve(cwd, "")
                        If local Is Nothing OrElse Not Directory.Exists(local) Then
                            writer.WriteLine("550 no such folder")
                        Else
                            Dim names As IEnumerable(Of String) = Directory.GetFileSystemEntries(local).Select(Function(p) If(command = "NLST", Path.GetFileName(p), Listed(p)))
                            Transfer(writer, data, Sub(s)
                                                       Dim bytes() As Byte = Encoding.UTF8.GetBytes(String.Concat(names.Select(Function(n) n & vbCrLf)))
                                                       s.Write(bytes, 0, bytes.Length)
                                                   End Sub)
                        End If
                    Case "STOR"
                        If local Is Nothing OrElse Not Directory.Exists(Path.GetDirectoryName(local)) Then
                            writer.WriteLine("550 no such folder")
                        Else
                            Transfer(writer, data, Sub(s)
                                                       Using file As New FileStream(local, FileMode.Create, FileAccess.Write)
                                                           s.CopyTo(file)
                                                       End Using
                                                   End Sub)
                        End If
                    Case "RETR"
                        If local Is Nothing OrElse Not File.Exists(local) Then
                            writer.WriteLine("550 no such file")
                        Else
                            Transfer(writer, data, Sub(s)
                                                       Using file As New FileStream(local, FileMode.Open, FileAccess.Read)
                                                           file.CopyTo(s)
                                                       End Using
                                                   End Sub)
                        End If
                    Case "SIZE"
                        writer.WriteLine(If(local IsNot Nothing AndAlso File.Exists(local), "213 " & New FileInfo(local).Length, "550 no such file"))
                    Case "DELE"
                        If local IsNot Nothing AndAlso File.Exists(local) Then
                            File.Delete(local)
                            writer.WriteLine("250 deleted")
                        Else
                            writer.WriteLine("550 no such file")
                        End If
                    Case "MKD"
                        If local Is Nothing OrElse Directory.Exists(local) OrElse File.Exists(local) OrElse Not Directory.Exists(Path.GetDirectoryName(local)) Then
                            writer.WriteLine("550 can't make the folder")
                        Else
                            Directory.CreateDirectory(local)
                            writer.WriteLine("257 """ & arg & """ made")
                        End If
                    Case "QUIT"
                        writer.WriteLine("221 bye")
                        Exit Do
                    ' Any command not handled above gets 502 here, so PORT (active mode), RMD,
                    ' RNFR/RNTO, REST and APPE are refused; common FTP servers accept these, so a
                    ' client must use PASV or EPSV and can only list, make folders, store, send,
                    ' size and delete.
                    Case Else : writer.WriteLine("502 not implemented")
                End Select
            Loop
            data?.Stop()
        End Using
        client.Close()
    End Sub

    ''' <summary>A path of the session (absolute, or from the current folder) in the served folder; Nothing outside it.</summary>
    Private Function Resolve(ByVal cwd As String, ByVal path As String) As String
        path = path.Replace("\", "/")
        Dim full As String = IO.Path.GetFullPath(IO.Path.Combine(folder, (If(path.StartsWith("/"), path, cwd & "/" & path)).TrimStart("/"c)))
        Return If(full.TrimEnd(IO.Path.DirectorySeparatorChar).StartsWith(folder.TrimEnd(IO.Path.DirectorySeparatorChar)), full.TrimEnd(IO.Path.DirectorySeparatorChar), Nothing)
    End Function

    ''' <summary>A line of a LIST answer, in the Unix form.</summary>
    Private Shared Function Listed(ByVal path As String) As String
        Dim isDir As Boolean = Directory.Exists(path)
        Dim size As Long = If(isDir, 0, New FileInfo(path).Length)
        ' Every entry's date is written as month, day and time, with no year, even for files
        ' changed long ago; the Unix ls form that FTP servers commonly copy shows the year instead
        ' of the time for entries older than about six months.
        Return If(isDir, "d", "-") & "rw-r--r-- 1 ftp ftp " & size & " " & File.GetLastWriteTime(path).ToString("MMM dd HH:mm", Globalization.CultureInfo.InvariantCulture) & " " & IO.Path.GetFileName(path)
    End Function

    ''' <summary>Runs one transfer on the passive data connection between the 150 and 226 replies.</summary>
    Private Shared Sub Transfer(ByVal writer As StreamWriter, ByVal data As TcpListener, ByVal work As Action(Of Stream))
        If data Is Nothing Then
            writer.WriteLine("425 use PASV first")
            Exit Sub
        End If
        writer.WriteLine("150 opening data connection")
        Using connection As TcpClient = data.AcceptTcpClient(), s As NetworkStream = connection.GetStream()
            work(s)
        End Using
        writer.WriteLine("226 done")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub
End Class
