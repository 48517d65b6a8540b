Imports GaltaVia

''' <summary>Titles from the meta capture server and from a file, and commands on the control server.</summary>
Public Class RemoteTests

    <Fact>
    Public Sub MetaCaptureServerAnswersOkShowsTheTitleAndSendsItToTheStreams()
        Using server As New Icecast(18002)
            Ui.Run(Sub()
                       ' The settings string turns on the meta capture server on port 18083 and
                       ' sets the control port to 0.
                       Dim main As frmMainNew = Ui.StartProgram(settings:="MetaCaptureOption=2;MetaCapture=1;MetaCapturePort=18083;CtrlPort=0;MetaCapturePriority=1")
                       Dim row As ctlEncoder = Ui.AddEncoder(main, "Alpha", "127.0.0.1", 18002, 2, "a", Icecast.Password)
                       row.tglActive.IsOn = True
                       ' The wait covers both the mount and the meta capture socket being active,
                       ' so the title is not sent before the program listens.
                       Assert.True(Ui.Wait(Function() If(server.StatusJson(), "").Contains("/a") AndAlso main.SockMeta.IsActive, 20))
                       ' The line is sent while the UI keeps pumping, so the program can answer on
                       ' its UI thread. The %20 in the values must be decoded to a space.
                       Assert.Equal("Ok" & vbCrLf, Ui.SendWhilePumping(18083, "ARTIST=The%20Band&TITLE=Tune"))
                       ' The private field _currentMetadata is expected to hold the title first,
                       ' then " - ", then the artist.
                       Assert.True(Ui.Wait(Function() Ui.Field(Of String)(main, "_currentMetadata") = "Tune - The Band"))
                       Assert.True(Ui.Wait(Function() server.StatusJson().Contains("""title"":""Tune - The Band"""), 10))
                       Ui.CloseProgram(main)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ControlServerStartsAndStopsEncodersByNameAndPrefix()
        Using server As New Icecast(18003)
            Ui.Run(Sub()
                       Dim main As frmMainNew = Ui.StartProgram(settings:="CtrlPort=18050")
                       Ui.AddEncoder(main, "Alpha", "127.0.0.1", 18003, 2, "a", Icecast.Password)
                       ' Beta uses castAs 3, and both rows cast to separate mounts on the same
                       ' server.
                       Ui.AddEncoder(main, "Beta", "127.0.0.1", 18003, 2, "b", Icecast.Password, castAs:=3)
                       Assert.True(Ui.Wait(Function() main.SockServer.IsActive, 5))
                       ' Each command's reply is ignored, so the effects are checked through the
                       ' server's status and the log.
                       Dim command = Sub(line As String) Ui.SendWhilePumping(18050, line)
                       ' START with no name is expected to start every encoder.
                       command("START")
                       Assert.True(Ui.Wait(Function() If(server.StatusJson(), "").Contains("/a") AndAlso server.StatusJson().Contains("/b"), 20))
                       command("HELLO WORLD")
                       ' The name "BETA" must stop the row named "Beta", so names match regardless
                       ' of case. Later, "AL*" matches by prefix and "alpha" again ignores case.
                       command("STOP BETA")
                       Assert.True(Ui.Wait(Function() Not server.StatusJson().Contains("/b"), 15))
                       Assert.Contains("/a", server.StatusJson())
                       command("STOP AL*")
                       Assert.True(Ui.Wait(Function() Not server.StatusJson().Contains("/a"), 15))
                       command("START alpha")
                       Assert.True(Ui.Wait(Function() server.StatusJson().Contains("/a"), 15))
                       ' The unknown command must still be logged as received.
                       Assert.True(Ui.LogLines().Any(Function(l) l.Contains("Incoming Socket Command: HELLO WORLD")))
                       command("SILENCEDETECTOR ON")
                       ' One command must turn on both silence detection and the silence email,
                       ' and save OnSilenceEmergencyFile as "1".
                       Assert.True(Ui.Wait(Function() main.MainEncoder.SilenceDetection AndAlso main.MainEncoder.OnSilenceEmail, 5))
                       Assert.Equal("1", AppHost.AppHelpers.ReadSetting("Settings", "OnSilenceEmergencyFile", ""))
                       Ui.CloseProgram(main)
                   End Sub)
        End Using
    End Sub

End Class
