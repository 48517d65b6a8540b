' Stand-in for Un4seen BASS.NET's casting: a source connection to an Icecast or Shoutcast server,
' the server's title and statistics requests, and a small server of its own for listeners.
Imports Un4seen.Bass

Namespace Un4seen.Bass.AddOn.Enc

    Friend Class CastLink
        Public Host As String, Port As Integer, Mount As String, Sid As String
        Public User As String = "source", Password As String
        Public Dead As Boolean
        Private _client As TcpClient
        Private _stream As Stream

        Public ReadOnly Property IsIcecast As Boolean
            Get
                Return Mount IsNot Nothing
            End Get
        End Property

        ''' <summary>Nothing when the server string has no port.</summary>
        Public Shared Function Parse(server As String, pass As String) As CastLink
            Dim link As New CastLink
            Dim rest As String = server.Trim()
            Dim slash As Integer = rest.IndexOf("/"c)
            If slash >= 0 Then
                link.Mount = rest.Substring(slash)
                rest = rest.Substring(0, slash)
            ElseIf rest.Contains(",") Then
                link.Sid = rest.Substring(rest.IndexOf(","c) + 1)
                rest = rest.Substring(0, rest.IndexOf(","c))
            End If
            Dim colon As Integer = rest.LastIndexOf(":"c)
            If colon < 0 OrElse Not Integer.TryParse(rest.Substring(colon + 1), link.Port) Then Return Nothing
            link.Host = rest.Substring(0, colon)
            If pass.Contains(":") AndAlso (link.IsIcecast OrElse link.Sid IsNot Nothing) Then
                link.User = pass.Substring(0, pass.IndexOf(":"c))
                link.Password = pass.Substring(pass.IndexOf(":"c) + 1)
            Else
                link.Password = pass
            End If
            Return link
        End Function

        Private Function Open(port As Integer) As Stream
            _client = New TcpClient()
            _client.Connect(Host, port)
            _client.SendTimeout = 10000
            _client.ReceiveTimeout = 5000
            Return _client.GetStream()
        End Function

        Private Shared Function ReadLine(s As Stream) As String
            Dim line As New StringBuilder
            Do
                Dim b As Integer = s.ReadByte()
                If b < 0 OrElse b = 10 Then Exit Do
                If b <> 13 Then line.Append(ChrW(b))
            Loop
            Return line.ToString()
        End Function

        Private Shared Sub WriteText(s As Stream, text As String)
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(text)
            s.Write(bytes, 0, bytes.Length)
            s.Flush()
        End Sub

        ''' <summary>Logs in as a source and sends the stream's details; BASS_OK or the error BASS would give.</summary>
        Public Function Connect(content As String, name As String, url As String, genre As String, desc As String, headers As String, bitrate As Integer, pub As Boolean) As BASSError
            Try
                If IsIcecast Then
                    _stream = Open(Port)
                    WriteText(_stream, "SOURCE " & Mount & " HTTP/1.0" & vbCrLf &
                              "Authorization: Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(User & ":" & Password)) & vbCrLf &
                              "User-Agent: BASS" & vbCrLf & "Content-Type: " & content & vbCrLf &
                              "ice-name: " & name & vbCrLf & "ice-url: " & url & vbCrLf & "ice-genre: " & genre & vbCrLf &
                              "ice-description: " & desc & vbCrLf & "ice-bitrate: " & bitrate & vbCrLf &
                              "ice-public: " & If(pub, "1", "0") & vbCrLf & headers & vbCrLf)
                    Dim status As String = ReadLine(_stream)
                    Do While ReadLine(_stream) <> ""
                    Loop
                    If status.Contains(" 200") Then Return BASSError.BASS_OK
                    Close()
                    If status.Contains(" 401") Then Return BASSError.BASS_ERROR_CAST_DENIED
                    If status.Contains(" 403") Then Return BASSError.BASS_ERROR_ALREADY
                    Return BASSError.BASS_ERROR_UNKNOWN
                End If
                ' Shoutcast takes its source on the next port; version 2 takes "password:#sid".
                _stream = Open(Port + 1)
                WriteText(_stream, Password & If(Sid Is Nothing, "", ":#" & Sid) & vbCrLf)
                Dim answer As String = ReadLine(_stream)
                If Not answer.StartsWith("OK") Then
                    Close()
                    Return If(answer.ToLower().Contains("password"), BASSError.BASS_ERROR_CAST_DENIED, BASSError.BASS_ERROR_UNKNOWN)
                End If
                WriteText(_stream, "content-type:" & content & vbCrLf & "icy-name:" & name & vbCrLf & "icy-genre:" & genre & vbCrLf &
                          "icy-url:" & url & vbCrLf & "icy-pub:" & If(pub, "1", "0") & vbCrLf & "icy-br:" & bitrate & vbCrLf & headers & vbCrLf)
                Return BASSError.BASS_OK
            Catch ex As Exception
                Close()
                Return If(TypeOf ex Is IOException, BASSError.BASS_ERROR_UNKNOWN, BASSError.BASS_ERROR_FILEOPEN)
            End Try
        End Function

        Public Sub Send(data As Byte(), count As Integer)
            If Dead OrElse _stream Is Nothing Then Return
            Try
                _stream.Write(data, 0, count)
            Catch
                Dead = True
            End Try
        End Sub

        Public Sub Close()
            Dead = True
            Try
                _client?.Close()
            Catch
            End Try
        End Sub

        ''' <summary>An HTTP GET to the server's admin pages; Nothing when it fails.</summary>
        Private Function Request(path As String, Optional authorise As Boolean = False) As String
            Try
                Using client As New TcpClient()
                    client.Connect(Host, Port)
                    client.ReceiveTimeout = 5000
                    Dim s As Stream = client.GetStream()
                    WriteText(s, "GET " & path & " HTTP/1.0" & vbCrLf & "Host: " & Host & ":" & Port & vbCrLf & "User-Agent: Mozilla/5.0 (BASS)" & vbCrLf &
                              If(authorise, "Authorization: Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(User & ":" & Password)) & vbCrLf, "") & vbCrLf)
                    Dim reply As String = New StreamReader(s, Encoding.UTF8).ReadToEnd()
                    If Not reply.Split({vbLf}, 2, StringSplitOptions.None)(0).Contains(" 200") Then Return Nothing
                    Dim body As Integer = reply.IndexOf(vbCrLf & vbCrLf)
                    Return If(body < 0, "", reply.Substring(body + 4))
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        Public Function SetTitle(title As String) As Boolean
            Dim song As String = Uri.EscapeDataString(title)
            If IsIcecast Then Return Request("/admin/metadata?mode=updinfo&mount=" & Uri.EscapeDataString(Mount) & "&song=" & song, True) IsNot Nothing
            Return Request("/admin.cgi?" & If(Sid Is Nothing, "", "sid=" & Sid & "&") & "pass=" & Uri.EscapeDataString(Password) & "&mode=updinfo&song=" & song) IsNot Nothing
        End Function

        Public Function GetStats(pass As String) As String
            ' Any Icecast cast gives Nothing here, though BASS also reads Icecast statistics
            ' through its ICE and ICESERV statistics types.
            If IsIcecast Then Return Nothing
            Return Request("/admin.cgi?" & If(Sid Is Nothing, "", "sid=" & Sid & "&") & "pass=" & Uri.EscapeDataString(If(pass, Password)) & "&mode=viewxml")
        End Function
    End Class

    ''' <summary>The encoder as its own server: each listener gets an HTTP header, then the stream.</summary>
    Friend Class ListenerServer
        Private ReadOnly _listener As TcpListener
        Private ReadOnly _clients As New List(Of NetworkStream)
        Private ReadOnly _contentType As String

        Public Sub New(port As Integer, contentType As String)
            _contentType = contentType
            _listener = New TcpListener(Net.IPAddress.Any, port)
            _listener.Start()
            Dim accepter As New Thread(AddressOf AcceptClients) With {.IsBackground = True}
            accepter.Start()
        End Sub

        Private Sub AcceptClients()
            Try
                Do
                    Dim client As TcpClient = _listener.AcceptTcpClient()
                    Dim s As NetworkStream = client.GetStream()
                    Dim request As New StreamReader(s, Encoding.ASCII)
                    Do While Not String.IsNullOrEmpty(request.ReadLine())
                    Loop
                    Dim header As Byte() = Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Type: " & _contentType & vbCrLf & vbCrLf)
                    s.Write(header, 0, header.Length)
                    SyncLock _clients
                        _clients.Add(s)
                    End SyncLock
                Loop
            Catch
                ' The listener was stopped.
            End Try
        End Sub

        Public Sub Send(data As Byte(), count As Integer)
            SyncLock _clients
                For Each s In _clients.ToList()
                    Try
                        s.Write(data, 0, count)
                    Catch
                        _clients.Remove(s)
                    End Try
                Next
            End SyncLock
        End Sub

        Public Sub Close()
            _listener.Stop()
            SyncLock _clients
                For Each s In _clients
                    s.Close()
                Next
                _clients.Clear()
            End SyncLock
        End Sub
    End Class

End Namespace
