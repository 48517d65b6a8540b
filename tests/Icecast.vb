Imports System.Net

''' <summary>
''' A private Debian icecast2 on 127.0.0.1 for the casting tests, with its own port, folders and
''' source password.
''' </summary>
Public Class Icecast
    Implements IDisposable

    ''' <summary>
    ''' The generated config uses this value as both the source and the admin password. Rows given
    ''' anything else are refused.
    ''' </summary>
    Public Const Password As String = "test-source-pass"
    Public ReadOnly Port As Integer
    Private ReadOnly _folder As String
    Private ReadOnly _server As Process

    Public Sub New(port As Integer)
        Me.Port = port
        ' The folder is named after the port, so servers on different ports keep separate configs
        ' and logs.
        _folder = Path.Combine(Path.GetTempPath(), "icecast-" & port)
        Directory.CreateDirectory(Path.Combine(_folder, "log"))
        ' The folder tree is opened to all users so the server can write its log folder whatever
        ' user it ends up running as. The config asks it to change owner to nobody.
        Process.Start("chmod", "-R 777 " & _folder).WaitForExit()
        File.WriteAllText(Path.Combine(_folder, "icecast.xml"),
            "<icecast><limits><sources>10</sources><source-timeout>10</source-timeout></limits>" &
            "<authentication><source-password>" & Password & "</source-password><admin-user>admin</admin-user><admin-password>" & Password & "</admin-password></authentication>" &
            "<hostname>127.0.0.1</hostname><listen-socket><port>" & port & "</port><bind-address>127.0.0.1</bind-address></listen-socket>" &
            "<paths><basedir>/usr/share/icecast2</basedir><logdir>" & Path.Combine(_folder, "log") & "</logdir><webroot>/usr/share/icecast2/web</webroot><adminroot>/usr/share/icecast2/admin</adminroot></paths>" &
            "<logging><errorlog>error.log</errorlog><loglevel>2</loglevel></logging>" &
            "<security><chroot>0</chroot><changeowner><user>nobody</user><group>nogroup</group></changeowner></security></icecast>")
        _server = Process.Start(New ProcessStartInfo("icecast2", "-c " & Path.Combine(_folder, "icecast.xml")) With {.UseShellExecute = False})
        ' The constructor polls status every 100 ms for up to ten seconds. If the server never
        ' answers it returns anyway, and the tests' own waits then fail.
        Dim until As Date = Now.AddSeconds(10)
        Do Until StatusJson() IsNot Nothing OrElse Now > until
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>The server's status-json.xsl, Nothing while it does not answer.</summary>
    Public Function StatusJson() As String
        Try
            Using client As New WebClient
                ' Any failure, such as a refused connection, timeout or error status, is caught
                ' and becomes Nothing, which the callers read as "not answering yet".
                Return client.DownloadString("http://127.0.0.1:" & Port & "/status-json.xsl")
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>The first bytes a listener of the mount gets.</summary>
    Public Function Listen(mount As String, count As Integer) As Byte()
        ' The mount is expected to start with "/", since it is appended directly after host:port.
        Dim request As HttpWebRequest = WebRequest.CreateHttp("http://127.0.0.1:" & Port & mount)
        request.Timeout = 10000
        Using response As WebResponse = request.GetResponse(), s As Stream = response.GetResponseStream()
            Dim data(count - 1) As Byte
            Dim got As Integer = 0
            ' Read may return fewer bytes than asked for, so the loop continues until count bytes
            ' arrive or the stream ends. Only the bytes actually received are returned.
            Do While got < count
                Dim n As Integer = s.Read(data, got, count - got)
                If n <= 0 Then Exit Do
                got += n
            Loop
            Return data.Take(got).ToArray()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill runs only if the process is still alive. The wait of up to five seconds gives the
        ' port time to close before a test starts another server on it.
        If Not _server.HasExited Then _server.Kill()
        _server.WaitForExit(5000)
    End Sub

End Class
