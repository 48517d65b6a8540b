' Stand-in for SocketTools.SocketWrench: a blocking TCP client over System.Net with timeouts.
Namespace SocketTools
    ''' <summary>
    ''' Connect opens a TcpClient whose one-second receive time-out makes Read return 0 rather than
    ''' block; Write and Read map strings to bytes with one fixed code page and give -1 without a
    ''' connection, and Read disconnects on end of stream or any other error.
    ''' </summary>
    Public Class SocketWrench
        Implements IDisposable

        Public Enum ErrorCode
            errorNone = 0
            errorNotConnected = 1
            errorOperationFailed = 2
        End Enum

        Private _client As TcpClient
        Public ReadOnly Property LastError As ErrorCode
        Public ReadOnly Property LastErrorString As String = ""

        ''' <summary>Stores the key; checks nothing.</summary>
        Public Function Initialize(key As String) As Boolean
            Return True
        End Function

        Public Function Connect(host As String, port As Integer) As Boolean
            Try
                _client = New TcpClient()
                _client.Connect(host, port)
                _client.ReceiveTimeout = 1000
                Return True
            Catch ex As Exception
                _client = Nothing
                _LastError = ErrorCode.errorNotConnected
                _LastErrorString = If(ex.InnerException, ex).Message
                Return False
            End Try
        End Function

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return _client IsNot Nothing AndAlso _client.Connected
            End Get
        End Property

        Public Function Write(data As String, length As Integer) As Integer
            If Not IsConnected Then
                _LastError = ErrorCode.errorNotConnected
                Return -1
            End If
            Dim bytes As Byte() = Encoding.GetEncoding(28591).GetBytes(data.Substring(0, Math.Min(length, data.Length)))
            Try
                _client.GetStream().Write(bytes, 0, bytes.Length)
                Return bytes.Length
            Catch ex As Exception
                _LastError = ErrorCode.errorOperationFailed
                _LastErrorString = ex.Message
                Return -1
            End Try
        End Function

        ''' <summary>Reads up to length bytes into buffer; 0 on a time-out, -1 at the end of the connection.</summary>
        Public Function Read(ByRef buffer As String, length As Integer) As Integer
            buffer = ""
            If Not IsConnected Then Return -1
            Dim bytes(Math.Max(1, length) - 1) As Byte
            Try
                Dim n As Integer = _client.GetStream().Read(bytes, 0, bytes.Length)
                If n <= 0 Then
                    Disconnect()
                    Return -1
                End If
                buffer = Encoding.GetEncoding(28591).GetString(bytes, 0, n)
                Return n
            Catch ex As IOException When TypeOf ex.InnerException Is SocketException AndAlso (CType(ex.InnerException, SocketException).SocketErrorCode = SocketError.TimedOut OrElse CType(ex.InnerException, SocketException).SocketErrorCode = SocketError.WouldBlock)
                Return 0
            Catch ex As Exception
                _LastErrorString = ex.Message
                Disconnect()
                Return -1
            End Try
        End Function

        Public Function Disconnect() As Boolean
            _client?.Close()
            _client = Nothing
            Return True
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Disconnect()
        End Sub
    End Class
End Namespace
