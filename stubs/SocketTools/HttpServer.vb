' Stand-in for SocketTools.HttpServer: serves the files of its Directory over HTTP/1.0 and raises
' OnCommand for each request; a response sent during OnCommand replaces the file.
Namespace SocketTools
    Public Class HttpServer
        Implements IDisposable

        Public Class CommandEventArgs
            Inherits EventArgs
            Public Property Parameters As String
            Public Property ClientId As Integer
        End Class

        Public Event OnCommand(sender As Object, e As CommandEventArgs)

        Private _listener As TcpListener
        Private ReadOnly _responses As New Dictionary(Of Integer, String)
        Private Shared _nextClient As Integer

        Public Property ServerName As String
        Public Property ServerAddress As String = "0.0.0.0"
        Public Property ServerPort As Integer = 80
        Public Property Identity As String = ""
        Public Property Directory As String = ""
        ''' <summary>
        ''' MaxClients through HiddenFiles are only held and change nothing here. Any number of
        ''' clients is served, each with a 5-second receive timeout, and Secure gives no TLS, unlike
        ''' SocketTools, where Secure makes the server use TLS.
        ''' </summary>
        Public Property MaxClients As Integer
        Public Property IdleTime As Integer
        Public Property CacheTime As Integer
        Public Property Secure As Boolean
        Public Property LocalUser As Boolean
        Public Property MultiUser As Boolean
        Public Property LockFiles As Boolean
        Public Property Restricted As Boolean
        Public Property [ReadOnly] As Boolean
        Public Property HiddenFiles As Boolean

        ''' <summary>Stores the key; checks nothing.</summary>
        Public Function Initialize(key As String) As Boolean
            Return True
        End Function

        Public ReadOnly Property IsActive As Boolean
            Get
                Return _listener IsNot Nothing
            End Get
        End Property

        Public Function Start() As Boolean
            Try
                _listener = Listening.Listen(ServerAddress, ServerPort, AddressOf Serve)
            Catch
                _listener = Nothing
                Return False
            End Try
            Return True
        End Function

        Private Sub Serve(client As TcpClient)
            Using client
                Try
                    client.ReceiveTimeout = 5000
                    Dim s As NetworkStream = client.GetStream()
                    Dim reader As New StreamReader(s, Encoding.ASCII)
                    Dim request As String() = (If(reader.ReadLine(), "")).Split(" "c)
                    Do While Not String.IsNullOrEmpty(reader.ReadLine())
                    Loop
                    Dim target As String = If(request.Length > 1, request(1), "/")
                    Dim id As Integer = Interlocked.Increment(_nextClient)
                    RaiseEvent OnCommand(Me, New CommandEventArgs With {.Parameters = If(target.Contains("?"), target.Substring(target.IndexOf("?"c) + 1), ""), .ClientId = id})
                    Dim body As Byte() = Nothing, status As String = "200 OK", type As String = "text/html"
                    Dim answer As String = Nothing
                    SyncLock _responses
                        If _responses.TryGetValue(id, answer) Then _responses.Remove(id)
                    End SyncLock
                    If answer IsNot Nothing Then
                        body = Encoding.UTF8.GetBytes(answer)
                        type = "text/plain"
                    Else
                        Dim name As String = Uri.UnescapeDataString(target.Split("?"c)(0)).TrimStart("/"c)
                        If name = "" Then name = "index.htm"
                        Dim file As String = Path.GetFullPath(Path.Combine(Directory, name))
                        If file.StartsWith(Path.GetFullPath(Directory)) AndAlso IO.File.Exists(file) Then
                            body = IO.File.ReadAllBytes(file)
                            If Not (file.EndsWith(".htm") OrElse file.EndsWith(".html")) Then type = "application/octet-stream"
                        Else
                            status = "404 Not Found"
                            body = Encoding.ASCII.GetBytes("Not Found")
                        End If
                    End If
                    Dim header As Byte() = Encoding.ASCII.GetBytes("HTTP/1.0 " & status & vbCrLf & "Server: " & Identity & vbCrLf & "Content-Type: " & type & vbCrLf & "Content-Length: " & body.Length & vbCrLf & vbCrLf)
                    s.Write(header, 0, header.Length)
                    s.Write(body, 0, body.Length)
                Catch
                    ' The client went away.
                End Try
            End Using
        End Sub

        Public Function SendResponse(clientId As Integer, status As Integer, text As String) As Boolean
            SyncLock _responses
                _responses(clientId) = text
            End SyncLock
            Return True
        End Function

        Public Function [Stop]() As Boolean
            If _listener Is Nothing Then Return False
            _listener.Stop()
            _listener = Nothing
            Return True
        End Function

        Public Sub Reset()
            [Stop]()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub
    End Class
End Namespace
