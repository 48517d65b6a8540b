' Stand-in for Un4seen BASS.NET's BassEnc: encoding and casting do the real work. An encoder is the
' command-line program it names, run as a child process and fed 16-bit PCM on stdin at real-time pace
' (a tone at the channel's level, near-silence when it is silent); with BASS_ENCODE_PCM it is a WAV file
' writer. Its output goes to an Icecast or Shoutcast server as a source, or to listeners of its own.
Imports System.Runtime.InteropServices

Namespace Un4seen.Bass.AddOn.Enc

    <Flags> Public Enum BASSEncode
        BASS_ENCODE_DEFAULT = 0
        BASS_ENCODE_NOHEAD = 1
        BASS_ENCODE_FP_16BIT = 4
        BASS_ENCODE_PCM = &H40
        BASS_ENCODE_LIMIT = &H2000
    End Enum

    Public Enum BASSEncodeServer
        BASS_ENCODE_SERVER_DEFAULT = 0
    End Enum

    Public Enum BASSEncodeStats
        BASS_ENCODE_STATS_SHOUT = 0
    End Enum

    Public Delegate Sub ENCODEPROC(handle As Integer, channel As Integer, buffer As IntPtr, length As Integer, user As IntPtr)
    Public Delegate Sub ENCODENOTIFYPROC(handle As Integer, status As Integer, user As IntPtr)
    Public Delegate Function ENCODECLIENTPROC(handle As Integer, connect As Boolean, client As String, headers As StringBuilder, user As IntPtr) As Boolean

    Public NotInheritable Class BassEnc
        Public Const BASS_ENCODE_TYPE_MP3 As String = "audio/mpeg"
        Public Const BASS_ENCODE_TYPE_AAC As String = "audio/aacp"
        Public Const BASS_ENCODE_TYPE_OGG As String = "application/ogg"

        Private Shared ReadOnly Jobs As New Dictionary(Of Integer, EncoderJob)

        Private Shared Function Job(handle As Integer) As EncoderJob
            SyncLock Jobs
                Dim j As EncoderJob = Nothing
                Jobs.TryGetValue(handle, j)
                Engine.Ok(j IsNot Nothing)
                Return j
            End SyncLock
        End Function

        Friend Shared Sub StopAll()
            For Each j In Jobs.Values.ToList()
                BASS_Encode_Stop(j.Handle)
            Next
        End Sub

        Public Shared Function BASS_Encode_Start(channel As Integer, cmdline As String, flags As BASSEncode, proc As ENCODEPROC, user As IntPtr) As Integer
            Dim c As Channel = Engine.Find(channel)
            If c Is Nothing Then Return Engine.Fail(Of Integer)(BASSError.BASS_ERROR_HANDLE)
            Dim j As New EncoderJob With {.Handle = Engine.NewHandle(), .Channel = channel, .Freq = c.Freq, .Chans = c.Chans, .Proc = proc, .User = user}
            ' The PCM piped to a program never has a WAV header and is always 16-bit, so
            ' BASS_ENCODE_NOHEAD and BASS_ENCODE_FP_16BIT change nothing; BASS writes a WAV header
            ' first unless NOHEAD is set.
            Dim code As BASSError = j.Open(cmdline, flags.HasFlag(BASSEncode.BASS_ENCODE_PCM))
            If code <> BASSError.BASS_OK Then Return Engine.Fail(Of Integer)(code)
            SyncLock Jobs
                Jobs(j.Handle) = j
            End SyncLock
            Return j.Handle
        End Function

        Public Shared Function BASS_Encode_Stop(handle As Integer) As Boolean
            Return BASS_Encode_StopEx(handle, False)
        End Function

        ''' <summary>With queue, the encoder gets the end of its input and finishes its file by itself.</summary>
        Public Shared Function BASS_Encode_StopEx(handle As Integer, queue As Boolean) As Boolean
            Dim j As EncoderJob = Job(handle)
            If j Is Nothing Then Return False
            SyncLock Jobs
                Jobs.Remove(handle)
            End SyncLock
            j.Close(queue)
            Return True
        End Function

        Public Shared Function BASS_Encode_IsActive(handle As Integer) As BASSActive
            Dim j As EncoderJob = Job(handle)
            If j Is Nothing OrElse Not j.Alive Then Return BASSActive.BASS_ACTIVE_STOPPED
            Return If(j.Paused, BASSActive.BASS_ACTIVE_PAUSED, BASSActive.BASS_ACTIVE_PLAYING)
        End Function

        Public Shared Function BASS_Encode_SetNotify(handle As Integer, proc As ENCODENOTIFYPROC, user As IntPtr) As Boolean
            Dim j As EncoderJob = Job(handle)
            ' The notify proc is stored but nothing calls it, so the program never hears that an
            ' encoder or cast has died, unlike in BASS.
            If j IsNot Nothing Then j.Notify = proc
            Return j IsNot Nothing
        End Function

        Public Shared Function BASS_Encode_SetPaused(handle As Integer, paused As Boolean) As Boolean
            Dim j As EncoderJob = Job(handle)
            If j IsNot Nothing Then j.Paused = paused
            Return j IsNot Nothing
        End Function

        ''' <summary>Serves the encoder's output to listeners on the port; returns the port, 0 when it is taken.</summary>
        Public Shared Function BASS_Encode_ServerInit(handle As Integer, port As String, buffer As Integer, burst As Integer, flags As BASSEncodeServer, proc As ENCODECLIENTPROC, user As IntPtr) As Integer
            Dim j As EncoderJob = Job(handle)
            If j Is Nothing Then Return 0
            Dim number As Integer
            ' Only the number after the last colon is used, so an address to bind to is dropped.
            ' buffer, burst, flags and proc are ignored, and proc is never called when a listener
            ' connects or leaves; BASS calls it then and lets it refuse the client.
            If Not Integer.TryParse(port.Substring(port.LastIndexOf(":"c) + 1), number) Then Return Engine.Fail(Of Integer)(BASSError.BASS_ERROR_ILLPARAM)
            Try
                j.Server = New ListenerServer(number, j.ContentType)
            Catch ex As SocketException
                Return Engine.Fail(Of Integer)(BASSError.BASS_ERROR_BUSY)
            End Try
            Return number
        End Function

        ''' <summary>Connects to the server as a source: "host:port/mount" Icecast, "host:port,sid" Shoutcast 2, "host:port" Shoutcast 1.</summary>
        Public Shared Function BASS_Encode_CastInit(handle As Integer, server As String, pass As String, content As String, name As String, url As String, genre As String, desc As String, headers As String, bitrate As Integer, pub As Boolean) As Boolean
            Dim j As EncoderJob = Job(handle)
            If j Is Nothing Then Return False
            If j.Cast IsNot Nothing Then Return Engine.Fail(Of Boolean)(BASSError.BASS_ERROR_ALREADY)
            Dim link As CastLink = CastLink.Parse(server, pass)
            If link Is Nothing Then Return Engine.Fail(Of Boolean)(BASSError.BASS_ERROR_ILLPARAM)
            Dim code As BASSError = link.Connect(content, name, url, genre, desc, headers, bitrate, pub)
            If code <> BASSError.BASS_OK Then Return Engine.Fail(Of Boolean)(code)
            j.Cast = link
            Return Engine.Ok(True)
        End Function

        Public Shared Function BASS_Encode_CastSetTitle(handle As Integer, title As Byte(), url As Byte()) As Boolean
            Dim j As EncoderJob = Job(handle)
            If j Is Nothing OrElse j.Cast Is Nothing Then Return False
            ' url is ignored here.
            Return j.Cast.SetTitle(Encoding.UTF8.GetString(title))
        End Function

        ''' <summary>Shoutcast's XML statistics; Nothing for an Icecast cast.</summary>
        Public Shared Function BASS_Encode_CastGetStats(handle As Integer, type As BASSEncodeStats, pass As String) As String
            Dim j As EncoderJob = Job(handle)
            If j Is Nothing OrElse j.Cast Is Nothing Then Return Nothing
            ' type is ignored; the Shoutcast XML page is fetched whatever statistics were asked
            ' for.
            Dim stats As String = j.Cast.GetStats(pass)
            If stats Is Nothing Then Engine.Fail(Of String)(BASSError.BASS_ERROR_NOTAVAIL)
            Return stats
        End Function
    End Class

    ''' <summary>One running encoder: the child process (or WAV file) and the threads that feed and drain it.</summary>
    Friend Class EncoderJob
        Public Handle, Channel, Freq, Chans As Integer
        Public Proc As ENCODEPROC
        Public Notify As ENCODENOTIFYPROC
        Public User As IntPtr
        Public Paused As Boolean
        Public Cast As CastLink
        Public Server As ListenerServer
        Public ContentType As String = BassEnc.BASS_ENCODE_TYPE_MP3
        Private _process As Process
        Private _wav As FileStream
        Private _closing As Boolean

        Public Function Open(cmdline As String, pcm As Boolean) As BASSError
            If pcm Then
                Try
                    _wav = New FileStream(cmdline, FileMode.Create, FileAccess.Write)
                    WriteWavHeader(0)
                Catch
                    Return BASSError.BASS_ERROR_CREATE
                End Try
            Else
                Dim program As String = cmdline.Trim()
                Dim args As String = ""
                If program.StartsWith("""") Then
                    args = program.Substring(program.IndexOf(""""c, 1) + 1)
                    program = program.Substring(1, program.IndexOf(""""c, 1) - 1)
                ElseIf program.Contains(" ") Then
                    args = program.Substring(program.IndexOf(" "c) + 1)
                    program = program.Substring(0, program.IndexOf(" "c))
                End If
                Dim path As String = FindProgram(program)
                If path Is Nothing Then Return BASSError.BASS_ERROR_FILEOPEN
                If path.Contains("ogg") OrElse path.Contains("opus") Then ContentType = BassEnc.BASS_ENCODE_TYPE_OGG
                If path.Contains("ffmpeg") Then ContentType = BassEnc.BASS_ENCODE_TYPE_AAC
                If IO.Path.DirectorySeparatorChar = "/"c Then args = args.Replace("\"c, "/"c)
                Try
                    _process = Process.Start(New ProcessStartInfo(path, args) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True})
                Catch
                    Return BASSError.BASS_ERROR_FILEOPEN
                End Try
                AddHandler _process.ErrorDataReceived, Sub(s, e)
                                                       End Sub
                _process.BeginErrorReadLine()
                Dim reader As New Thread(AddressOf Drain) With {.IsBackground = True}
                reader.Start()
            End If
            Dim feeder As New Thread(AddressOf Feed) With {.IsBackground = True}
            feeder.Start()
            Return BASSError.BASS_OK
        End Function

        ''' <summary>The program named, found on PATH without its ".exe" (oggenc2 may be oggenc, ffmpeg-lite ffmpeg).</summary>
        Private Shared Function FindProgram(program As String) As String
            Dim name As String = IO.Path.GetFileNameWithoutExtension(program.Replace("\"c, "/"c))
            Dim names As New List(Of String) From {name}
            If name.StartsWith("oggenc") Then names.Add("oggenc")
            If name.StartsWith("ffmpeg") Then names.Add("ffmpeg")
            For Each n In names
                For Each folder In (If(Environment.GetEnvironmentVariable("PATH"), "")).Split(IO.Path.PathSeparator)
                    For Each candidate In {IO.Path.Combine(folder, n), IO.Path.Combine(folder, n & ".exe")}
                        If IO.File.Exists(candidate) Then Return candidate
                    Next
                Next
            Next
            Return Nothing
        End Function

        Public ReadOnly Property Alive As Boolean
            Get
                If _closing Then Return False
                If _process IsNot Nothing AndAlso _process.HasExited Then Return False
                If Cast IsNot Nothing AndAlso Cast.Dead Then Return False
                Return True
            End Get
        End Property

        ''' <summary>Real-time PCM while the channel plays: a 440 Hz tone at the channel's level, over a dither.</summary>
        Private Sub Feed()
            Dim clock As Stopwatch = Stopwatch.StartNew()
            Dim sent As Long = 0, phase As Long = 0
            Dim noise As New Random()
            Dim bytesPerSecond As Integer = Freq * Chans * 2
            While Not _closing
                Thread.Sleep(40)
                If Paused OrElse Not Engine.IsPlaying(Channel) Then
                    clock.Restart()
                    sent = 0
                    Continue While
                End If
                Dim due As Long = CLng(clock.Elapsed.TotalSeconds * bytesPerSecond) - sent
                due -= due Mod (Chans * 2)
                If due <= 0 Then Continue While
                Dim level As Integer = Math.Min(32000, Engine.Level(Channel))
                Dim block(CInt(due) - 1) As Byte
                For i As Integer = 0 To block.Length - 1 Step Chans * 2
                    ' Silence carries a dither of a few steps, as a real input's noise floor does.
                    Dim sample As Short = CShort(level * Math.Sin(2 * Math.PI * 440 * phase / Freq) + noise.Next(-2, 3))
                    For ch As Integer = 0 To Chans - 1
                        block(i + ch * 2) = CByte(sample And &HFF)
                        block(i + ch * 2 + 1) = CByte((sample >> 8) And &HFF)
                    Next
                    phase += 1
                Next
                sent += due
                Try
                    If _wav IsNot Nothing Then
                        SyncLock _wav
                            If _wav.CanWrite Then _wav.Write(block, 0, block.Length)
                        End SyncLock
                    ElseIf _process IsNot Nothing AndAlso Not _process.HasExited Then
                        _process.StandardInput.BaseStream.Write(block, 0, block.Length)
                        _process.StandardInput.BaseStream.Flush()
                    End If
                Catch
                    ' The encoder has gone; Alive reports it.
                End Try
            End While
        End Sub

        ''' <summary>The encoder's output goes to the callback, the server cast and the listeners.</summary>
        Private Sub Drain()
            Dim buffer(16383) As Byte
            Dim output As Stream = _process.StandardOutput.BaseStream
            Do
                Dim n As Integer
                Try
                    n = output.Read(buffer, 0, buffer.Length)
                Catch
                    n = 0
                End Try
                If n <= 0 Then Exit Do
                If Proc IsNot Nothing Then
                    Dim pinned As GCHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned)
                    Try
                        Proc(Handle, Channel, pinned.AddrOfPinnedObject(), n, User)
                    Catch
                    Finally
                        pinned.Free()
                    End Try
                End If
                Cast?.Send(buffer, n)
                Server?.Send(buffer, n)
            Loop
        End Sub

        Private Sub WriteWavHeader(dataBytes As Integer)
            Dim w As New BinaryWriter(_wav, Encoding.ASCII, True)
            _wav.Position = 0
            w.Write(Encoding.ASCII.GetBytes("RIFF"))
            w.Write(36 + dataBytes)
            w.Write(Encoding.ASCII.GetBytes("WAVEfmt "))
            w.Write(16)
            w.Write(CShort(1))
            w.Write(CShort(Chans))
            w.Write(Freq)
            w.Write(Freq * Chans * 2)
            w.Write(CShort(Chans * 2))
            w.Write(CShort(16))
            w.Write(Encoding.ASCII.GetBytes("data"))
            w.Write(dataBytes)
            w.Flush()
            _wav.Seek(0, SeekOrigin.End)
        End Sub

        Public Sub Close(queue As Boolean)
            _closing = True
            If _wav IsNot Nothing Then
                SyncLock _wav
                    WriteWavHeader(CInt(_wav.Length - 44))
                    _wav.Close()
                End SyncLock
            End If
            If _process IsNot Nothing Then
                Dim p As Process = _process
                Dim finish As New Thread(Sub()
                                             Try
                                                 p.StandardInput.Close()
                                                 If Not queue OrElse Not p.WaitForExit(10000) Then p.Kill()
                                             Catch
                                                 ' Already ended.
                                             End Try
                                         End Sub) With {.IsBackground = True}
                finish.Start()
                If Not queue Then finish.Join(2000)
            End If
            Cast?.Close()
            Server?.Close()
        End Sub
    End Class

End Namespace
