' Stand-in for SocketTools' SmtpClient, MailMessage and DnsClient: a real MIME message, sent over
' SMTP (EHLO, optional STARTTLS or TLS, AUTH LOGIN, MAIL, RCPT, DATA) with System.Net sockets.
Imports System.Net.Security

Namespace SocketTools
    Public Class MailMessage
        Private ReadOnly _to As New List(Of String)
        Private _subject As String = "", _text As String = "", _html As String = ""
        Private ReadOnly _files As New List(Of String)

        Public Property Sender As String = ""
        Public Property Priority As String = ""
        Public ReadOnly Property LastError As Integer

        ''' <summary>Stores the key; checks nothing.</summary>
        Public Function Initialize(key As String) As Boolean
            Return True
        End Function

        Public Function ComposeMessage(from As String, [to] As String, cc As String, bcc As String, subject As String, text As String, html As String) As Boolean
            _to.Clear()
            For Each list In {[to], cc, bcc}
                _to.AddRange((If(list, "")).Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(a) a.Trim()).Where(Function(a) a <> ""))
            Next
            _LastError = If(_to.Count = 0, 1, 0)
            Sender = from
            _subject = subject
            _text = text
            _html = html
            _files.Clear()
            Priority = ""
            Return _to.Count > 0
        End Function

        Public ReadOnly Property Recipients As Integer
            Get
                Return _to.Count
            End Get
        End Property

        Public ReadOnly Property Recipient(index As Integer) As String
            Get
                Return _to(index)
            End Get
        End Property

        Public Function AttachFile(path As String) As Boolean
            If Not File.Exists(path) Then Return False
            _files.Add(path)
            Return True
        End Function

        ''' <summary>The whole message as it goes over the wire, built when read.</summary>
        Public ReadOnly Property Message As String
            Get
                Dim m As New StringBuilder
                Dim boundary As String = "=_" & Guid.NewGuid().ToString("N")
                m.Append("From: " & Sender & vbCrLf & "To: " & String.Join(", ", _to) & vbCrLf)
                m.Append("Subject: =?utf-8?B?" & Convert.ToBase64String(Encoding.UTF8.GetBytes(_subject)) & "?=" & vbCrLf)
                m.Append("Date: " & DateTime.Now.ToString("ddd, dd MMM yyyy HH:mm:ss ", Globalization.CultureInfo.InvariantCulture) & DateTime.Now.ToString("zzz").Replace(":", "") & vbCrLf)
                If Priority <> "" Then m.Append("X-Priority: " & Priority & vbCrLf)
                m.Append("MIME-Version: 1.0" & vbCrLf)
                Dim isHtml As Boolean = _html <> ""
                Dim body As String = "Content-Type: " & If(isHtml, "text/html", "text/plain") & "; charset=utf-8" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf &
                    Convert.ToBase64String(Encoding.UTF8.GetBytes(If(isHtml, _html, _text)), Base64FormattingOptions.InsertLineBreaks) & vbCrLf
                If _files.Count = 0 Then Return m.Append(body).ToString()
                m.Append("Content-Type: multipart/mixed; boundary=""" & boundary & """" & vbCrLf & vbCrLf & "--" & boundary & vbCrLf & body)
                For Each f In _files
                    m.Append("--" & boundary & vbCrLf & "Content-Type: application/octet-stream; name=""" & Path.GetFileName(f) & """" & vbCrLf &
                             "Content-Transfer-Encoding: base64" & vbCrLf & "Content-Disposition: attachment; filename=""" & Path.GetFileName(f) & """" & vbCrLf & vbCrLf &
                             Convert.ToBase64String(File.ReadAllBytes(f), Base64FormattingOptions.InsertLineBreaks) & vbCrLf)
                Next
                Return m.Append("--" & boundary & "--" & vbCrLf).ToString()
            End Get
        End Property
    End Class

    Public Class SmtpClient
        Private _client As TcpClient
        Private _stream As Stream
        Private _reader As StreamReader

        Public Property HostName As String = ""
        Public Property RemotePort As Integer = 25
        Public Property UserName As String = ""
        Public Property Password As String = ""
        Public Property Secure As Boolean
        Public Property Extended As Boolean
        Public ReadOnly Property LastErrorString As String = ""

        ''' <summary>Stores the key; checks nothing.</summary>
        Public Function Initialize(key As String) As Boolean
            Return True
        End Function

        Public Sub Reset()
            Disconnect()
            HostName = ""
            RemotePort = 25
            UserName = ""
            Password = ""
            Secure = False
            Extended = False
            _LastErrorString = ""
        End Sub

        ''' <summary>Sends one command; True when the reply has the expected code.</summary>
        Private Function Command(text As String, expected As String) As Boolean
            If text IsNot Nothing Then
                Dim bytes As Byte() = Encoding.UTF8.GetBytes(text & vbCrLf)
                _stream.Write(bytes, 0, bytes.Length)
            End If
            Dim line As String
            Do
                line = _reader.ReadLine()
                If line Is Nothing Then Exit Do
            Loop While line.Length > 3 AndAlso line(3) = "-"c
            If line Is Nothing OrElse Not line.StartsWith(expected) Then
                _LastErrorString = If(line, "The server closed the connection")
                Return False
            End If
            Return True
        End Function

        Private Sub StartTls()
            Dim ssl As New SslStream(_client.GetStream(), False, Function() True)
            ssl.AuthenticateAsClient(HostName)
            _stream = ssl
            _reader = New StreamReader(ssl, Encoding.UTF8)
        End Sub

        Public Function Connect() As Boolean
            Try
                _client = New TcpClient()
                _client.Connect(HostName, RemotePort)
                _client.ReceiveTimeout = 15000
                _client.SendTimeout = 15000
                _stream = _client.GetStream()
                _reader = New StreamReader(_stream, Encoding.UTF8)
                If Secure AndAlso RemotePort = 465 Then StartTls()
                If Not Command(Nothing, "220") Then Return False
                Dim greeting As String = If(Extended, "EHLO ", "HELO ") & Dns.GetHostName()
                If Not Command(greeting, "250") Then Return False
                If Secure AndAlso RemotePort <> 465 Then
                    If Not Command("STARTTLS", "220") Then Return False
                    StartTls()
                    If Not Command(greeting, "250") Then Return False
                End If
                If UserName <> "" Then
                    If Not Command("AUTH LOGIN", "334") Then Return False
                    If Not Command(Convert.ToBase64String(Encoding.UTF8.GetBytes(UserName)), "334") Then Return False
                    If Not Command(Convert.ToBase64String(Encoding.UTF8.GetBytes(Password)), "235") Then Return False
                End If
                Return True
            Catch ex As Exception
                _LastErrorString = If(ex.InnerException, ex).Message
                Disconnect()
                Return False
            End Try
        End Function

        Private Shared Function Address(text As String) As String
            If text.Contains("<") Then Return text.Substring(text.LastIndexOf("<"c) + 1).TrimEnd(">"c, " "c)
            Return text.Trim()
        End Function

        Public Function SendMessage(from As String, [to] As String, message As String) As Boolean
            Try
                If Not Command("MAIL FROM:<" & Address(from) & ">", "250") Then Return False
                If Not Command("RCPT TO:<" & Address([to]) & ">", "25") Then Return False
                If Not Command("DATA", "354") Then Return False
                Dim lines As String() = message.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
                Dim data As String = String.Join(vbCrLf, lines.Select(Function(l) If(l.StartsWith("."), "." & l, l))) & vbCrLf & "."
                Return Command(data, "250")
            Catch ex As Exception
                _LastErrorString = ex.Message
                Return False
            End Try
        End Function

        Public Function Disconnect() As Boolean
            Try
                If _client IsNot Nothing AndAlso _client.Connected Then Command("QUIT", "221")
            Catch
            End Try
            _client?.Close()
            _client = Nothing
            Return True
        End Function
    End Class

    Public Class DnsClient
        ''' <summary>Stores the key; checks nothing.</summary>
        Public Function Initialize(key As String) As Boolean
            Return True
        End Function
    End Class
End Namespace
