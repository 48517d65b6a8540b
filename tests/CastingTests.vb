Imports GaltaVia

''' <summary>Casting to a local Icecast server through an encoder row's switch, as a user starts it.</summary>
Public Class CastingTests

    ''' <summary>
    ''' Casting is switched on and off only through the row's toggle, as a user would do it. The
    ''' Icecast server is created first and disposed last, so it still answers when /live is
    ''' expected to disappear from its status.
    ''' </summary>
    <Fact>
    Public Sub SwitchOnCastsMp3ToIcecastWithTitleAndStatsAndSwitchOffRemovesTheMount()
        Using server As New Icecast(18000)
            Ui.Run(Sub()
                       Dim main As frmMainNew = Ui.StartProgram()
                       ' This row uses server type index 2 with mount "live" and the server's own
                       ' source password. No castAs is given, so the later checks take the row's
                       ' default format to be MP3 at 128 kbit/s.
                       Dim row As ctlEncoder = Ui.AddEncoder(main, "Studio One", "127.0.0.1", 18000, 2, "live", Icecast.Password)
                       row.tglActive.IsOn = True
                       ' StatusJson returns Nothing while the server is not answering, so If
                       ' substitutes an empty string before Contains is called.
                       Assert.True(Ui.Wait(Function() If(server.StatusJson(), "").Contains("/live"), 20), "the mount did not appear")
                       Dim status As String = server.StatusJson()
                       ' None of these three values is set by the test. They come from a new row's
                       ' defaults, with the server name expected to be the description followed by
                       ' " stream".
                       Assert.Contains("""server_name"":""Studio One stream""", status)
                       Assert.Contains("""genre"":""Test Genre""", status)
                       Assert.Contains("""bitrate"":128", status)
                       Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.Contains("Studio One Connected (127.0.0.1)")), 5))

                       ' Listen returns fewer bytes only if the stream ends early, so the length
                       ' check on the next line also catches a short read.
                       Dim mp3 As Byte() = server.Listen("/live", 4096)
                       ' An MPEG audio frame header starts with eleven set bits: a 0xFF byte
                       ' followed by a byte whose top three bits are set. Only the first 4000
                       ' start positions are scanned, which keeps i + 1 inside the 4096-byte
                       ' buffer.
                       Assert.True(mp3.Length = 4096 AndAlso Enumerable.Range(0, 4000).Any(Function(i) mp3(i) = &HFF AndAlso (mp3(i + 1) And &HE0) = &HE0), "no MP3 frames")

                       ' The title is set on the encoder directly. The server shows it as the
                       ' mount's title once the metadata update arrives.
                       row.Encoder.SetTitle("Artist - Song")
                       Assert.True(Ui.Wait(Function() server.StatusJson().Contains("""title"":""Artist - Song"""), 10))

                       ' Switching off must drop the source connection, so the mount leaves the
                       ' status. It must also end the lame process, which is checked only after
                       ' the mount has gone.
                       row.tglActive.IsOn = False
                       Assert.True(Ui.Wait(Function() Not server.StatusJson().Contains("/live"), 15), "the mount stayed")
                       Assert.False(Process.GetProcessesByName("lame").Any(), "an encoder process was left")
                       Ui.CloseProgram(main)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordAndStoppedServerShowTheirMessagesAndTheEncoderReconnects()
        Ui.Run(Sub()
                   Dim main As frmMainNew = Ui.StartProgram()
                   ' A start that fails with an error must not hold StopCasting for ever.
                   AppHost.AppHelpers.SaveSetting("Settings", "DeviceType", "none")
                   Dim broken As ctlEncoder = Ui.AddEncoder(main, "Broken", "127.0.0.1", 18001, 2, "broken", Icecast.Password)
                   broken.tglActive.IsOn = True
                   ' One pump lets the start run and fail, because DeviceType is "none", before
                   ' StopCasting is called.
                   Ui.Pump(1)
                   ' StopCasting runs on a background thread so that a call that never returns
                   ' fails the test at Join's five-second limit instead of hanging the run.
                   Dim stopper As New Threading.Thread(AddressOf broken.Encoder.StopCasting) With {.IsBackground = True}
                   stopper.Start()
                   Assert.True(stopper.Join(5000), "StopCasting waits for ever after a failed start")
                   broken.tglActive.IsOn = False
                   ' The device type is set back before the next rows start.
                   AppHost.AppHelpers.SaveSetting("Settings", "DeviceType", "0")
                   Using server As New Icecast(18001)
                       ' The server is running here, so the log must show the server's refusal of
                       ' the wrong password rather than a connection failure.
                       Dim wrong As ctlEncoder = Ui.AddEncoder(main, "Wrong Pass", "127.0.0.1", 18001, 2, "wrong", "not-the-password", castAs:=3)
                       wrong.tglActive.IsOn = True
                       Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.Contains("Wrong Pass Couldn't Connect - Password invalid. Access denied.")), 10))
                       wrong.tglActive.IsOn = False
                   End Using
                   ' The server from the block above has been disposed, so this row's first
                   ' attempt cannot connect. The row keeps trying, and a new server on the same
                   ' port shows whether it reconnects.
                   Dim ogg As ctlEncoder = Ui.AddEncoder(main, "Ogg Stream", "127.0.0.1", 18001, 2, "ogg", Icecast.Password, castAs:=3)
                   ogg.Encoder.Channels = 1
                   ogg.tglActive.IsOn = True
                   Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.Contains("Ogg Stream Couldn't Connect - Cannot connect to the server.")), 10))
                   Using server As New Icecast(18001)
                       Assert.True(Ui.Wait(Function() If(server.StatusJson(), "").Contains("/ogg"), 20), "no reconnect")
                       Assert.Contains("application/ogg", server.StatusJson())
                       ' Every Ogg page begins with the capture pattern "OggS", so a new
                       ' listener's first four bytes must be exactly that.
                       Assert.Equal("OggS", Text.Encoding.ASCII.GetString(server.Listen("/ogg", 4)))
                       ' The mono stream keeps time: its granule position (samples) grows as the clock does.
                       Dim lastGranule As Func(Of Long) = Function()
                                                              ' Each call opens a new listener and reads 70000
                                                              ' bytes. It then finds every "OggS" and reads the
                                                              ' 64-bit granule position at offset 6 of that page
                                                              ' header, keeping the largest. Candidates stop at
                                                              ' pages.Length - 14 so the 8-byte read at i + 6
                                                              ' stays inside the buffer.
                                                              Dim pages As Byte() = server.Listen("/ogg", 70000)
                                                              Return Enumerable.Range(0, pages.Length - 14).Where(Function(i) Text.Encoding.ASCII.GetString(pages, i, 4) = "OggS").Max(Function(i) BitConverter.ToInt64(pages, i + 6))
                                                          End Function
                       Dim first As Long = lastGranule(), since As Date = Now
                       Ui.Pump(5)
                       ' For example, a granule growth of 220500 samples is 220500 / 44100 = 5
                       ' seconds of audio. That must lie within 25% either side of the wall-clock
                       ' time that passed.
                       Dim seconds As Double = (lastGranule() - first) / 44100.0
                       Assert.InRange(seconds, 0.75 * (Now - since).TotalSeconds, 1.25 * (Now - since).TotalSeconds)
                       Using listener As New Net.WebClient
                           ' OpenRead leaves the listener connected until the WebClient is
                           ' disposed, so the server counts exactly one listener during the wait.
                           listener.OpenRead("http://127.0.0.1:18001/ogg")
                           Assert.True(Ui.Wait(Function() ogg.CurrentListeners.Text = "1" AndAlso ogg.PeakListeners.Text <> "0", 40), "no listener statistics")
                           ' The peak label's right edge must stay within the row, so a non-zero
                           ' count does not push the label past the row's width.
                           Assert.InRange(ogg.PeakListeners.Right, 0, ogg.Width)
                       End Using
                   End Using
                   Ui.CloseProgram(main)
               End Sub)
    End Sub

End Class
