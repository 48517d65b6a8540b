' Stand-in for SocketTools.InternetServer: a TCP server over System.Net. Each client has a handle
' that is unique across all servers; OnConnect and OnRead come on background threads; Read returns
' what has arrived; Write and WriteLine send to the client named by its handle.
Namespace SocketTools
    Public Class InternetServer
        Implements IDisposable

        Public Enum AcceptOptions
            [Default] = 0
            Suspended = 1
        End Enum

        Public Class ConnectEventArgs
            Inherits EventArgs
            Public Sub New(handle As Integer)
                Me.Handle = handle
            End Sub
            Public ReadOnly Property Handle As Integer
        End Class

        Public Class ReadEventArgs
            Inherits EventArgs
            Public Sub New(handle As Integer)
                Me.Handle = handle
            End Sub
            Public ReadOnly Property Handle As Integer
        End Class

        Public Event OnConnect(sender As Object, e As ConnectEventArgs)
        Public Event OnRead(sender As Object, e As ReadEventArgs)

        Private Class Client
            Public Socket As TcpClient
            Public ReadOnly Pending As New StringBuilder
        End Class

        Private Shared _nextHandle As Integer
        Private Shared ReadOnly AllClients As New Dictionary(Of Integer, Client)
        Private _listener As TcpListener
        Private ReadOnly _mine As New List(Of Integer)

        Public ReadOnly Property LastErrorString As String = ""
        Public ReadOnly Property ServerHandle As Integer

        Public ReadOnly Property IsActive As Boolean
            Get
                Return _listener IsNot Nothing
            End Get
        End Property

        ''' <summary>The port listened on; 0 while the server is stopped.</summary>
        Public ReadOnly Property ServerPort As Integer
            Get
                Return If(_listener Is Nothing, 0, CType(_listener.LocalEndpoint, IPEndPoint).Port)
            End Get
        End Property

        Public Function Start(address As String, port As Integer, backlog As Integer) As Boolean
            Try
                _listener = Listening.Listen(address, port, AddressOf AddClient, Math.Max(1, Math.Min(backlog, 100)))
            Catch ex As Exception
                _listener = Nothing
                _LastErrorString = ex.Message
                Return False
            End Try
            _ServerHandle = Interlocked.Increment(_nextHandle)
            Return True
        End Function

        Private Sub AddClient(socket As TcpClient)
            Dim c As New Client With {.Socket = socket}
            Dim handle As Integer = Interlocked.Increment(_nextHandle)
            SyncLock AllClients
                AllClients(handle) = c
                _mine.Add(handle)
            End SyncLock
            ReadClient(handle, c)
        End Sub

        Private Sub ReadClient(handle As Integer, c As Client)
            RaiseEvent OnConnect(Me, New ConnectEventArgs(handle))
            Dim buffer(4095) As Byte
            Try
                Do
                    Dim n As Integer = c.Socket.GetStream().Read(buffer, 0, buffer.Length)
                    If n <= 0 Then Exit Do
                    SyncLock c.Pending
                        c.Pending.Append(Encoding.UTF8.GetString(buffer, 0, n))
                    End SyncLock
                    RaiseEvent OnRead(Me, New ReadEventArgs(handle))
                Loop
            Catch
                ' The client or the server closed the connection.
            End Try
            Drop(handle)
        End Sub

        Private Shared Sub Drop(handle As Integer)
            SyncLock AllClients
                Dim c As Client = Nothing
                If AllClients.TryGetValue(handle, c) Then c.Socket.Close()
                AllClients.Remove(handle)
            End SyncLock
        End Sub

        Private Shared Function Find(handle As Integer) As Client
            SyncLock AllClients
                Dim c As Client = Nothing
                AllClients.TryGetValue(handle, c)
                Return c
            End SyncLock
        End Function

        ''' <summary>Takes everything received from the client so far; the length read, -1 for an unknown client.</summary>
        Public Function Read(handle As Integer, ByRef buffer As String) As Integer
            Dim c As Client = Find(handle)
            If c Is Nothing Then Return -1
            SyncLock c.Pending
                buffer = c.Pending.ToString()
                c.Pending.Clear()
            End SyncLock
            Return buffer.Length
        End Function

        Public Function Write(handle As Integer, data As String, length As Integer) As Integer
            Dim c As Client = Find(handle)
            If c Is Nothing Then Return -1
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(data.Substring(0, Math.Min(length, data.Length)))
            Try
                c.Socket.GetStream().Write(bytes, 0, bytes.Length)
            Catch ex As Exception
                _LastErrorString = ex.Message
                Return -1
            End Try
            Return bytes.Length
        End Function

        ''' <summary>Sends the text with a line end, unless it ends with one already.</summary>
        Public Function WriteLine(handle As Integer, data As String, length As Integer) As Integer
            data = data.Substring(0, Math.Min(length, data.Length))
            Return Write(handle, If(data.EndsWith(vbCrLf), data, data & vbCrLf), Integer.MaxValue)
        End Function

        Public Function Accept(handle As Integer, options As AcceptOptions) As Boolean
            Return Find(handle) IsNot Nothing
        End Function

        Public Function [Stop]() As Boolean
            If _listener Is Nothing Then Return False
            _listener.Stop()
            _listener = Nothing
            SyncLock AllClients
                For Each h In _mine
                    Drop(h)
                Next
                _mine.Clear()
            End SyncLock
            Return True
        End Function

        Public Sub Reset()
            [Stop]()
            _LastErrorString = ""
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub
    End Class

    Friend Module Listening
        ''' <summary>Listens on address:port and hands each client to serve, on a thread of its own, until the listener is stopped.</summary>
        Friend Function Listen(address As String, port As Integer, serve As Action(Of TcpClient), Optional backlog As Integer = SocketOptionName.MaxConnections) As TcpListener
            Dim listener As New TcpListener(IPAddress.Parse(address), port)
            listener.Start(backlog)
            Dim accepter As New Thread(Sub()
                                           Try
                                               Do
                                                   Dim client As TcpClient = listener.AcceptTcpClient()
                                                   Dim worker As New Thread(Sub() serve(client)) With {.IsBackground = True}
                                                   worker.Start()
                                               Loop
                                           Catch
                                               ' The listener was stopped.
                                           End Try
                                       End Sub) With {.IsBackground = True}
            accepter.Start()
            Return listener
        End Function
    End Module
End Namespace
