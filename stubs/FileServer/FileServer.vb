' Replacement of the file server that holds the sales check-in photos (100_part downloads them):
' an HTTP server on 127.0.0.1 that serves the files of a local folder by their paths.
Imports System.IO
Imports System.Net

Public Class FileServer
    Implements IDisposable
    Private ReadOnly listener As New HttpListener
    Private ReadOnly folder As String

    ''' <summary>The address the server answers on, e.g. http://127.0.0.1:8123 (no trailing /).</summary>
    Public ReadOnly Property Address As String

    ''' <summary>Starts serving the files under folder on a free port of 127.0.0.1.</summary>
    Public Sub New(ByVal folder As String)
        Me.folder = folder
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Address = "http://127.0.0.1:" & port
        listener.Prefixes.Add(Address & "/")
        listener.Start()
        listener.BeginGetContext(AddressOf Serve, Nothing)
    End Sub

    ''' <summary>The number of requests answered.</summary>
    Public Property Requests As Integer

    Private Sub Serve(ByVal result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = listener.EndGetContext(result)
        Catch ex As Exception
            Exit Sub
        End Try
        listener.BeginGetContext(AddressOf Serve, Nothing)
        Requests += 1
        Dim file As String = Path.Combine(folder, Uri.UnescapeDataString(context.Request.Url.AbsolutePath).TrimStart("/"c))
        Using response As HttpListenerResponse = context.Response
            If System.IO.File.Exists(file) Then
                Dim bytes() As Byte = System.IO.File.ReadAllBytes(file)
                response.ContentLength64 = bytes.Length
                response.OutputStream.Write(bytes, 0, bytes.Length)
            Else
                response.StatusCode = 404
            End If
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
