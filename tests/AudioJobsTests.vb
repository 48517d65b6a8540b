Imports GaltaVia

''' <summary>Silence detection with the emergency file and e-mails, the aux file, logging and the meters.</summary>
Public Class AudioJobsTests

    ''' <summary>
    ''' Every test puts its files under this one folder in the user's temp path. The logging tests
    ''' delete and recreate their own subfolder, so files from an earlier run are never counted.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "galtavia-tests")

    ''' <summary>
    ''' Returns only the e-mail keys of a settings string. Each pair ends in ';' so that callers can
    ''' append further keys straight after it. The port must be the one the test's SMTP sink listens
    ''' on, as with 12525 below.
    ''' </summary>
    Private Shared Function Mail(port As Integer) As String
        Return "EmailType=0;EmailServer=127.0.0.1;EmailSMTPPort=" & port & ";EmailUsername=;EmailFromEmail=livestream@example.org;EmailFrom=LiveStream;EmailTo=ops@example.org;EmailSSL=0;"
    End Function

    ''' <summary>
    ''' The sink stays up until Ui.Run has returned, so it can capture both the silence mail and the
    ''' later audio-returned mail; its port is the one handed to Mail, so the settings point the
    ''' program at this listener.
    ''' </summary>
    <Fact>
    Public Sub SilenceStartsTheEmergencyFileAndMailsAndReturningSoundFadesItOut()
        Directory.CreateDirectory(Folder)
        Dim emergency As String = Path.Combine(Folder, "emergency.wav")
        LocalPeers.WriteWav(emergency, 1)
        Using sink As New LocalPeers.SmtpSink(12525)
            Ui.Run(Sub()
                       ' The capture level is set to 0 before StartProgram, so the program hears
                       ' nothing from its first reading. 0 is below SilenceThreshold=10 in the
                       ' settings, and SilenceLength=2 sets how long that has to last.
                       Un4seen.Bass.Bass.StandInCaptureLevel = 0
                       Dim main As frmMainNew = Ui.StartProgram(settings:=Mail(12525) & "SilenceThreshold=10;SilenceLength=2;OnSilenceEmergencyFile=1;EmailSilence=1;EmergencyFile=" & emergency)
                       ' Both silence tests turn on an encoder row before they wait for detection,
                       ' each on its own port: 18100 here and 18102 in the SQL-queue test.
                       Dim row As ctlEncoder = Ui.AddEncoder(main, "Local", "", 18100, 2, "", "")
                       row.tglActive.IsOn = True
                       Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.EndsWith("Silence Detected")), 15))
                       ' The log line and the left meter's lower colour turning LightPink are
                       ' checked in one condition. The emergency file only counts as playing when
                       ' both have happened.
                       Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.EndsWith("Playing Emergency File")) AndAlso main.barLeft.ColorLower = Color.LightPink, 5))
                       Assert.True(Ui.Wait(Function() sink.WithSubject("Silence Detected").Any(), 10), "no silence e-mail")
                       Dim message As String = sink.WithSubject("Silence Detected").First()
                       ' The captured text holds the SMTP envelope as well as the headers. The
                       ' envelope addresses come from EmailFromEmail and EmailTo, and the From
                       ' header joins EmailFrom with that address.
                       Assert.Contains("MAIL FROM:<livestream@example.org>", message)
                       Assert.Contains("RCPT TO:<ops@example.org>", message)
                       Assert.Contains("From: LiveStream <livestream@example.org>", message)
                       Assert.Contains("Silence was detected on " & Environment.MachineName.ToUpper(), message)

                       ' 20000 is well above the threshold of 10. The return of sound has to be
                       ' logged, then the emergency file stopped and the colour set back to Green.
                       Un4seen.Bass.Bass.StandInCaptureLevel = 20000
                       Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.EndsWith("Audio Detected")), 5))
                       Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.EndsWith("Stopping Emergency File.")) AndAlso main.barLeft.ColorLower = Color.Green, 6))
                       Assert.True(Ui.Wait(Function() sink.WithSubject("Audio Detected").Any(), 10), "no audio-returned e-mail")
                       ' The level is a shared static value that outlives this run, so it is set
                       ' back to silence before the program closes.
                       Un4seen.Bass.Bass.StandInCaptureLevel = 0
                       Ui.CloseProgram(main)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub AuxFilePlaysIntoTheStreamsAndFadesOnCommand()
        Directory.CreateDirectory(Folder)
        Dim aux As String = Path.Combine(Folder, "aux.wav")
        LocalPeers.WriteWav(aux, 30)
        Ui.Run(Sub()
                   Un4seen.Bass.Bass.StandInCaptureLevel = 0
                   ' CtrlPort=18051 is the port the commands below are sent to. They are sent only
                   ' once main.SockServer reports that it is listening.
                   Dim main As frmMainNew = Ui.StartProgram(settings:="CtrlPort=18051")
                   Assert.True(Ui.Wait(Function() main.SockServer.IsActive, 5))
                   Ui.SendWhilePumping(18051, "FILEPLAY " & aux)
                   Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.Contains("Playing Aux File = ")), 5))
                   ' The capture level is 0, so a left meter above 20 can only come from the aux
                   ' file's own signal reaching the mix.
                   Assert.True(Ui.Wait(Function() main.barLeft.Value > 20, 5), "the aux file is not in the mix")
                   Ui.SendWhilePumping(18051, "FILEFADE")
                   Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.EndsWith("Stopping Aux File.")), 6))
                   ' A missing file must not start playback. After a short pump, exactly one
                   ' "Playing Aux File = " line is still expected, the one from the first command.
                   Ui.SendWhilePumping(18051, "FILEPLAY " & Path.Combine(Folder, "missing.wav"))
                   Ui.Pump(1)
                   Assert.Equal(1, Ui.LogLines().Count(Function(l) l.Contains("Playing Aux File = ")))
                   Ui.CloseProgram(main)
               End Sub)
    End Sub

    <Fact>
    Public Sub LoggingWritesAFileForEachSplitOnlyInScheduledHours()
        Dim logs As String = Path.Combine(Folder, "logs")
        If Directory.Exists(logs) Then Directory.Delete(logs, True)
        Directory.CreateDirectory(logs)
        ' Started just before a minute turns, the first file and the first split would come together.
        If Now.Second >= 55 Then Threading.Thread.Sleep((61 - Now.Second) * 1000)
        Ui.Run(Sub()
                   ' LoggingSplit=1 with LogToFileType=4 produces .wav files. The first file is
                   ' expected within 5 and the second within 65, which is after the next split.
                   Dim main As frmMainNew = Ui.StartProgram(settings:="LogWhenCasting=1;LogToFileType=4;LoggingSplit=1;LogPath=" & logs)
                   Assert.True(Ui.Wait(Function() Directory.GetFiles(logs, "*.wav").Length = 1, 5))
                   Dim first As String = Directory.GetFiles(logs, "*.wav")(0)
                   ' The file name is expected to be eight digits, a hyphen, six digits and
                   ' ".wav".
                   Assert.Matches("^\d{8}-\d{6}\.wav$", Path.GetFileName(first))
                   Assert.True(Ui.Wait(Function() Directory.GetFiles(logs, "*.wav").Length = 2, 65), "no new file at the split")
                   Dim header As Byte() = File.ReadAllBytes(first).Take(44).ToArray()
                   Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(header, 0, 4))
                   ' Bytes 4 to 7 of the header hold the RIFF size, which must equal the file
                   ' length minus 8. For example, a 176,444-byte file must carry 176,436, which
                   ' shows the size was filled in after the audio was written.
                   Assert.Equal(New FileInfo(first).Length - 8, BitConverter.ToInt32(header, 4))
                   ' 44100 * 4 = 176,400 bytes, one second of 16-bit stereo at 44.1 kHz, so the
                   ' first file must hold more than that.
                   Assert.True(New FileInfo(first).Length > 44100 * 4)
                   Ui.CloseProgram(main)
               End Sub)
        Dim hour As Integer = Now.Hour
        ' DayOfWeek counts Sunday as 0, and (d + 6) Mod 7 moves Monday to 0 and Sunday to 6. For
        ' example, Wednesday (3) gives 9 Mod 7 = 2.
        Dim day As Integer = (CInt(Now.DayOfWeek) + 6) Mod 7
        Dim schedule As New Text.StringBuilder("[")
        For d As Integer = 0 To 6
            ' The result is seven arrays of 24 booleans, Monday first. Every entry is true except
            ' the current day and hour, so logging is switched off only now.
            schedule.Append("[" & String.Join(",", Enumerable.Range(0, 24).Select(Function(h) If(d = day AndAlso h = hour, "false", "true"))) & "]" & If(d < 6, ",", "]"))
        Next
        Directory.Delete(logs, True)
        Directory.CreateDirectory(logs)
        Ui.Run(Sub()
                   Dim main As frmMainNew = Ui.StartProgram(settings:="LogWhenCasting=1;LogToFileType=0;LoggingSplit=60;LogPath=" & logs & ";LogSchedule=" & schedule.ToString())
                   Ui.Pump(3)
                   ' The current hour is unscheduled, so after three pumps no file of any kind may
                   ' exist in the freshly emptied folder.
                   Assert.Empty(Directory.GetFiles(logs))
                   Ui.CloseProgram(main)
               End Sub)
    End Sub

    <Fact>
    Public Sub MetersFollowTheInputAndTheLevelIsSentToTheMonitor()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 11072)
        listener.Start()
        Dim received As String = ""
        ' The thread plays the monitor. It reads just one line from the first connection on port
        ' 11072, and Ui.Wait polls `received` until that line arrives.
        Dim reader As New Threading.Thread(Sub()
                                               Using client = listener.AcceptTcpClient()
                                                   received = New StreamReader(client.GetStream()).ReadLine()
                                               End Using
                                           End Sub) With {.IsBackground = True}
        reader.Start()
        Ui.Run(Sub()
                   Un4seen.Bass.Bass.StandInCaptureLevel = 16384
                   Dim main As frmMainNew = Ui.StartProgram(settings:="SendLevelsToMonitor=1;SQLServer=127.0.0.1\none;MonitorPort=11072;MultiStation=2")
                   ' 16384 is half of 32768, and both meters are expected to read exactly 50.
                   Assert.True(Ui.Wait(Function() main.barLeft.Value = 50 AndAlso main.barRight.Value = 50, 5))
                   Assert.True(Ui.Wait(Function() received <> "", 5), "no level sent")
                   Assert.Contains("""Value"":50", received)
                   ' The line has to carry the level and MultiStation=2 from the settings, written
                   ' as "Multistation".
                   Assert.Contains("""Multistation"":2", received)
                   Un4seen.Bass.Bass.StandInCaptureLevel = 0
                   ' With the input back at 0, the meter must be seen at exactly 48. It falls
                   ' gradually rather than dropping straight to 0.
                   Assert.True(Ui.Wait(Function() main.barLeft.Value = 48, 3), "the meter does not fall back")
                   Ui.CloseProgram(main)
               End Sub)
        listener.Stop()
    End Sub

    <Fact>
    Public Sub MaintenanceDeletesOldLogAudioAndEventLogs()
        Dim logs As String = Path.Combine(Folder, "maintenance")
        Directory.CreateDirectory(logs)
        ' Event logs are looked for in Logs-LiveStream beside the test binary, while audio logs
        ' are in the LogPath folder.
        Dim events As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs-LiveStream")
        Dim oldAudio As String = Path.Combine(logs, "old.mp3"), newAudio As String = Path.Combine(logs, "new.mp3"), oldEvents As String = Path.Combine(events, "old Event Log.log")
        For Each f In {oldAudio, newAudio, oldEvents}
            File.WriteAllText(f, "x")
        Next
        ' Only the files dated 50 days back count as old. new.mp3 keeps the current time and must
        ' survive the run.
        File.SetLastWriteTime(oldAudio, Now.AddDays(-50))
        File.SetLastWriteTime(oldEvents, Now.AddDays(-50))
        Ui.Run(Sub()
                   Dim main As frmMainNew = Ui.StartProgram(settings:="LogPath=" & logs)
                   ' Maintenance is built and started directly, after the program has started with
                   ' LogPath set to the test folder.
                   Dim job As New Maintenance
                   job.StartMaintenance()
                   Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.Contains("Maintenance: File Deleted: " & oldAudio)), 10))
                   Assert.True(Ui.LogLines().Any(Function(l) l.Contains("Maintenance: File Deleted: " & oldEvents)))
                   Assert.True(File.Exists(newAudio))
                   Assert.False(File.Exists(oldAudio) OrElse File.Exists(oldEvents))
                   Ui.CloseProgram(main)
               End Sub)
    End Sub

    <Fact>
    Public Sub MailForTheSqlServerQueueDoesNotStopTheProgramWhenThereIsNoServer()
        Ui.Run(Sub()
                   Un4seen.Bass.Bass.StandInCaptureLevel = 0
                   ' EmailType=1 is set with no server configured. The test only requires that
                   ' both silence and returning audio still get logged, so a failed mail attempt
                   ' must not stop detection.
                   Dim main As frmMainNew = Ui.StartProgram(settings:="EmailType=1;SilenceThreshold=10;SilenceLength=2;EmailSilence=1")
                   Ui.AddEncoder(main, "Local", "", 18102, 2, "", "").tglActive.IsOn = True
                   Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.EndsWith("Silence Detected")), 60))
                   Un4seen.Bass.Bass.StandInCaptureLevel = 20000
                   Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.EndsWith("Audio Detected")), 60))
                   Un4seen.Bass.Bass.StandInCaptureLevel = 0
                   Ui.CloseProgram(main)
               End Sub)
    End Sub

End Class
