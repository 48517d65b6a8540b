Imports GaltaVia

''' <summary>Start All and Stop All, start-up encoders, the built-in server, titles from a file and the HTTP server.</summary>
Public Class StreamingJobsTests

    <Fact>
    Public Sub StartAllAsksNothingStopAllAsksAndStartupEncodersStartOnTheirOwn()
        ' The server is disposed only after both program runs, so it stays up while the program is
        ' closed and started again.
        Using server As New Icecast(18004)
            Ui.Run(Sub()
                       Dim main As frmMainNew = Ui.StartProgram()
                       Dim a As ctlEncoder = Ui.AddEncoder(main, "Alpha", "127.0.0.1", 18004, 2, "a", Icecast.Password)
                       Dim b As ctlEncoder = Ui.AddEncoder(main, "Beta", "127.0.0.1", 18004, 2, "b", Icecast.Password, castAs:=3)
                       ' No message-box answer is queued before Start All, so the test relies on
                       ' Start All asking no question.
                       Ui.Click(main.cmdStartAll)
                       ' The If() turns a Nothing status into an empty string while the server has
                       ' nothing to report yet.
                       Assert.True(Ui.Wait(Function() If(server.StatusJson(), "").Contains("/a") AndAlso server.StatusJson().Contains("/b"), 20))
                       ' The answer is queued before the click because the question is modal; the
                       ' timer in AnswerMessageBox replies from inside the box's own message loop.
                       Ui.AnswerMessageBox(DialogResult.No)
                       Ui.Click(main.cmdStopAll)
                       ' Answering No leaves both encoders active, so both toggles must still be
                       ' on.
                       Assert.True(a.tglActive.IsOn AndAlso b.tglActive.IsOn)
                       Ui.AnswerMessageBox(DialogResult.Yes)
                       Ui.Click(main.cmdStopAll)
                       Assert.True(Ui.Wait(Function() Not server.StatusJson().Contains("/a") AndAlso Not server.StatusJson().Contains("/b"), 15))
                       ' The second run starts with clean:=False, keeping the registry and
                       ' encoders.xml, so this flag carries over.
                       a.Encoder.StartAtStartup = True
                       Ui.CloseProgram(main)
                   End Sub)
            Ui.Run(Sub()
                       Dim main As frmMainNew = Ui.StartProgram(clean:=False)
                       Assert.True(Ui.Wait(Function() If(server.StatusJson(), "").Contains("/a"), 20), "the start-up encoder did not start")
                       ' Only Alpha was marked for start-up, so Beta must not reach the server.
                       Assert.DoesNotContain("/b", server.StatusJson())
                       Ui.CloseProgram(main)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub BuiltInServerServesListenersAndTitlesComeFromTheFile()
        Dim titles As String = Path.Combine(Path.GetTempPath(), "galtavia-title.txt")
        ' With the " - " separator set below, these two lines join into the title "The Band -
        ' Tune".
        File.WriteAllLines(titles, {"The Band", "Tune"})
        Ui.Run(Sub()
                   ' StartProgram splits only on the first "=", so the separator keeps its spaces.
                   Dim main As frmMainNew = Ui.StartProgram(settings:="MetaCaptureOption=1;MetaFileSeperator= - ;MetaFile=" & titles)
                   Dim row As ctlEncoder = Ui.AddEncoder(main, "Local", "", 18101, 2, "", "")
                   ' An empty host leaves only the port in the stream URL.
                   Assert.Equal(":18101", row.Encoder.StreamURL)
                   row.tglActive.IsOn = True
                   Assert.True(Ui.Wait(Function() row.Encoder.IsActive, 10))
                   Dim data As Byte() = Nothing
                   ' The blocking read runs on its own thread so that Ui.Wait can keep pumping the
                   ' UI thread's messages.
                   Dim listener As New Threading.Thread(Sub()
                                                            Using client As New Net.WebClient, s As Stream = client.OpenRead("http://127.0.0.1:18101/")
                                                                data = New Byte(4095) {}
                                                                Dim got As Integer = 0
                                                                ' Read may return fewer bytes than asked, so the
                                                                ' loop runs until all 4096 bytes are filled.
                                                                Do While got < data.Length
                                                                    got += s.Read(data, got, data.Length - got)
                                                                Loop
                                                            End Using
                                                        End Sub)
                   listener.Start()
                   Assert.True(Ui.Wait(Function() Not listener.IsAlive, 10))
                   ' A 0xFF byte followed by a byte with its top three bits set is the MP3 frame
                   ' sync; i stops at 3999, so i+1 stays inside the buffer.
                   Assert.True(Enumerable.Range(0, 4000).Any(Function(i) data(i) = &HFF AndAlso (data(i + 1) And &HE0) = &HE0), "no MP3 frames")
                   Assert.True(Ui.Wait(Function() Ui.Field(Of String)(main, "_currentMetadata") = "The Band - Tune", 5))
                   Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.EndsWith("Local Meta Sent 'The Band - Tune'")), 5))
                   ' Rewriting the file must change the title within 5 s, showing the file is read
                   ' again.
                   File.WriteAllLines(titles, {"Other Band", "Song"})
                   Assert.True(Ui.Wait(Function() Ui.Field(Of String)(main, "_currentMetadata") = "Other Band - Song", 5))
                   Ui.CloseProgram(main)
               End Sub)
    End Sub

    <Fact>
    Public Sub HttpServerServesItsFolder()
        Ui.Run(Sub()
                   File.WriteAllText(Path.Combine(AppHost.AppHelpers.ModuleSetting("HttpServer"), "index.htm"), "OK (status page)")
                   Dim main As frmMainNew = Ui.StartProgram(settings:="MetaCapturePort=18084")
                   Dim page As String = Nothing
                   Dim fetch As New Threading.Thread(Sub()
                                                         ' Twenty tries with 250 ms pauses give the server
                                                         ' about 5 s to start listening.
                                                         For attempt As Integer = 1 To 20
                                                             Try
                                                                 page = New Net.WebClient().DownloadString("http://127.0.0.1:18084/")
                                                                 Exit For
                                                             Catch ex As Net.WebException
                                                                 Threading.Thread.Sleep(250)
                                                             End Try
                                                         Next
                                                     End Sub)
                   fetch.Start()
                   Assert.True(Ui.Wait(Function() Not fetch.IsAlive, 10))
                   ' If every try failed, page is still Nothing and this check fails.
                   Assert.Equal("OK (status page)", page)
                   Ui.CloseProgram(main)
               End Sub)
    End Sub

End Class
