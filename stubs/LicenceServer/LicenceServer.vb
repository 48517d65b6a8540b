' Stand-in for the licence servers the program asks: LorreRio Monitor (ProLicense, port 1072) and
' the Licence class's server (port 1073). Every request line, in the program's key=value&... line
' protocol, is answered with a refusal: no licence, with its reason. Nothing here grants a licence.
' Usage: LicenceServer [port ...]   (default: 1072 1073), listening on 127.0.0.1.
Module LicenceServer

    Private Const Refusal As String = "connection=True&connectiontext=No%20licence%3A%20this%20is%20the%20stand-in%20licence%20server&hasalicense=False" &
        "&expirytext=Not%20Licensed&multistationcount=&errorcode=1&errortext=No%20licence%20(stand-in%20licence%20server)&licensetext=Not%20Licensed"

    Sub Main(args As String())
        Dim ports As Integer() = If(args.Length > 0, args.Select(Function(a) CInt(a)).ToArray(), {1072, 1073})
        For Each port In ports
            Dim listener As New TcpListener(IPAddress.Loopback, port)
            listener.Start()
            Dim accepter As New Thread(Sub() Serve(listener))
            accepter.Start()
        Next
        Console.WriteLine("Licence stand-in refusing on 127.0.0.1 port(s) " & String.Join(", ", ports))
    End Sub

    Private Sub Serve(listener As TcpListener)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Answer(client)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    Private Sub Answer(client As TcpClient)
        Using client
            Try
                client.ReceiveTimeout = 10000
                Dim reader As New IO.StreamReader(client.GetStream(), Text.Encoding.ASCII)
                Dim writer As New IO.StreamWriter(client.GetStream(), Text.Encoding.ASCII) With {.NewLine = vbCrLf, .AutoFlush = True}
                Dim request As String = reader.ReadLine()
                Do While request IsNot Nothing
                    Console.WriteLine("refused: " & request.Split("&"c)(0))
                    writer.WriteLine(Refusal)
                    request = reader.ReadLine()
                Loop
            Catch
                ' The client went away.
            End Try
        End Using
    End Sub

End Module
