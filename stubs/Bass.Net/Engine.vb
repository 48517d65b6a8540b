' Stand-in for Un4seen BASS.NET: the engine behind the handles. Channels, mixers and splits are
' bookkeeping with real timing: slides end after their time, file and memory streams after their
' length, and each fires its syncs. A channel's level is what it carries: the capture's level
' (silence unless a test set one), a file's peak, or the loudest source of a mixer times its volume.
' Sample data itself is not mixed.
Imports Un4seen.Bass

Friend Enum ChannelKind
    Record
    File
    Mixer
    Split
End Enum

Friend Class SyncEntry
    Public Handle As Integer
    Public Type As BASSSync
    Public Proc As SYNCPROC
    Public User As IntPtr
End Class

Friend Class Channel
    Public Handle As Integer
    Public Kind As ChannelKind
    Public Freq As Integer = 44100
    Public Chans As Integer = 2
    Public Playing As Boolean
    Public Looping As Boolean
    Public Peak As Integer = 16384
    Public LengthSeconds As Double = -1
    Public Created As DateTime = DateTime.UtcNow
    Public Ended As Boolean
    Public Source As Integer
    Public ReadOnly Sources As New List(Of Integer)
    Public ReadOnly Syncs As New List(Of SyncEntry)
    Public Frequency As Single
    Private _volume As Single = 1, _slideFrom As Single, _slideTo As Single
    Private _slideStart As DateTime, _slideMs As Integer = -1

    ''' <summary>Reads a WAV's format, length and peak; other audio is timed with ffprobe where it can be.</summary>
    Public Shared Function FromAudio(data As Byte(), file As String) As Channel
        Dim c As New Channel With {.Kind = ChannelKind.File}
        If data.Length > 12 AndAlso Encoding.ASCII.GetString(data, 0, 4) = "RIFF" AndAlso Encoding.ASCII.GetString(data, 8, 4) = "WAVE" Then
            Dim pos As Integer = 12, bits As Integer = 16
            While pos + 8 <= data.Length
                Dim id As String = Encoding.ASCII.GetString(data, pos, 4)
                Dim size As Integer = BitConverter.ToInt32(data, pos + 4)
                If id = "fmt " Then
                    c.Chans = BitConverter.ToInt16(data, pos + 10)
                    c.Freq = BitConverter.ToInt32(data, pos + 12)
                    bits = BitConverter.ToInt16(data, pos + 22)
                ElseIf id = "data" Then
                    size = Math.Min(size, data.Length - pos - 8)
                    c.LengthSeconds = size / (c.Freq * c.Chans * (bits \ 8))
                    ' Only 16-bit data is scanned for its peak; any other bit depth gets a fixed
                    ' 16384, whereas BASS reads the level from the decoded samples.
                    c.Peak = 0
                    If bits = 16 Then
                        For i As Integer = pos + 8 To pos + 8 + size - 2 Step 2
                            c.Peak = Math.Max(c.Peak, Math.Abs(CInt(BitConverter.ToInt16(data, i))))
                        Next
                    Else
                        c.Peak = 16384
                    End If
                    Exit While
                End If
                pos += 8 + size + (size And 1)
            End While
        ElseIf file IsNot Nothing Then
            Try
                ' The length of a non-WAV file comes only from ffprobe, unlike BASS, which decodes
                ' formats such as MP3 and OGG itself.
                Dim probe As Process = Process.Start(New ProcessStartInfo("ffprobe", "-v error -show_entries format=duration -of csv=p=0 """ & file & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Dim seconds As Double
                If Double.TryParse(probe.StandardOutput.ReadToEnd().Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, seconds) Then c.LengthSeconds = seconds
                probe.WaitForExit(5000)
            Catch
                ' Without ffprobe the stream plays until it is freed.
            End Try
        End If
        Return c
    End Function

    Public ReadOnly Property Volume As Single
        Get
            If _slideMs < 0 Then Return _volume
            Dim done As Double = Math.Min(1.0, (DateTime.UtcNow - _slideStart).TotalMilliseconds / Math.Max(1, _slideMs))
            Return CSng(_slideFrom + (_slideTo - _slideFrom) * done)
        End Get
    End Property

    Public Sub SetAttribute(attribute As BASSAttribute, value As Single)
        If attribute = BASSAttribute.BASS_ATTRIB_VOL Then
            _volume = value
            _slideMs = -1
        Else
            ' Every attribute other than volume is stored as Frequency in this stub, whereas BASS
            ' keeps each attribute, such as pan or frequency, apart.
            Frequency = value
        End If
    End Sub

    ''' <summary>A new slide replaces the old one, whose sync then never fires.</summary>
    Public Sub Slide(attribute As BASSAttribute, value As Single, time As Integer)
        If attribute <> BASSAttribute.BASS_ATTRIB_VOL Then
            ' A non-volume slide jumps to its target at once and fires no slide sync, unlike BASS,
            ' which moves the attribute over the given time.
            Frequency = value
            Return
        End If
        _slideFrom = Volume
        _slideTo = value
        _slideStart = DateTime.UtcNow
        _slideMs = Math.Max(0, time)
    End Sub

    Public Function IsSliding(attribute As BASSAttribute) As Boolean
        Return attribute = BASSAttribute.BASS_ATTRIB_VOL AndAlso _slideMs >= 0
    End Function

    ''' <summary>Ends a slide whose time is up; True when it did.</summary>
    Public Function FinishSlide() As Boolean
        If _slideMs < 0 OrElse (DateTime.UtcNow - _slideStart).TotalMilliseconds < _slideMs Then Return False
        _volume = _slideTo
        _slideMs = -1
        Return True
    End Function

    ''' <summary>Ends a file stream whose length has passed; True when it did.</summary>
    Public Function FinishStream() As Boolean
        If Kind <> ChannelKind.File OrElse Ended OrElse Looping OrElse LengthSeconds < 0 Then Return False
        If (DateTime.UtcNow - Created).TotalSeconds < LengthSeconds Then Return False
        Ended = True
        Return True
    End Function
End Class

Friend Module Engine
    Public ReadOnly Lock As New Object
    Private ReadOnly Channels As New Dictionary(Of Integer, Channel)
    Private _nextHandle As Integer = &H10000
    Public CaptureLevel As Integer
    Private _ticker As Timer

    <ThreadStatic> Private _lastError As BASSError

    Public ReadOnly Property LastError As BASSError
        Get
            Return _lastError
        End Get
    End Property

    Public Function NewHandle() As Integer
        Return Interlocked.Increment(_nextHandle)
    End Function

    Public Function Ok(result As Boolean) As Boolean
        _lastError = If(result, BASSError.BASS_OK, BASSError.BASS_ERROR_HANDLE)
        Return result
    End Function

    Public Function Fail(Of T)(code As BASSError) As T
        _lastError = code
        Return Nothing
    End Function

    Public Function Create(c As Channel) As Integer
        SyncLock Lock
            c.Handle = NewHandle()
            Channels(c.Handle) = c
            If _ticker Is Nothing Then _ticker = New Timer(AddressOf Tick, Nothing, 20, 20)
        End SyncLock
        _lastError = BASSError.BASS_OK
        Return c.Handle
    End Function

    Public Function Find(handle As Integer) As Channel
        SyncLock Lock
            Dim c As Channel = Nothing
            Channels.TryGetValue(handle, c)
            Return c
        End SyncLock
    End Function

    Public Function WithChannel(handle As Integer, action As Action(Of Channel)) As Boolean
        SyncLock Lock
            Dim c As Channel = Find(handle)
            If c IsNot Nothing Then action(c)
            Return Ok(c IsNot Nothing)
        End SyncLock
    End Function

    Public Function Free(handle As Integer) As Boolean
        SyncLock Lock
            If Not Channels.Remove(handle) Then Return Ok(False)
            For Each c In Channels.Values
                c.Sources.Remove(handle)
            Next
        End SyncLock
        Return Ok(True)
    End Function

    ''' <summary>Unplugs a channel from the mixer that holds it; False when none does.</summary>
    Public Function RemoveSource(handle As Integer) As Boolean
        SyncLock Lock
            Dim removed As Boolean
            For Each c In Channels.Values
                removed = c.Sources.Remove(handle) OrElse removed
            Next
            Return removed
        End SyncLock
    End Function

    Public Sub FreeKind(kind As ChannelKind)
        SyncLock Lock
            For Each h In Channels.Values.Where(Function(c) c.Kind = kind).Select(Function(c) c.Handle).ToList()
                Free(h)
            Next
        End SyncLock
    End Sub

    ''' <summary>BASS_Free: every channel and every encoder on them goes.</summary>
    Public Sub FreeAll()
        Un4seen.Bass.AddOn.Enc.BassEnc.StopAll()
        SyncLock Lock
            Channels.Clear()
        End SyncLock
    End Sub

    ''' <summary>What a channel carries now, on the 16-bit scale (0..32768).</summary>
    Public Function Level(handle As Integer, Optional depth As Integer = 0) As Integer
        SyncLock Lock
            Dim c As Channel = Find(handle)
            If c Is Nothing OrElse depth > 32 Then Return 0
            Select Case c.Kind
                Case ChannelKind.Record
                    Return CaptureLevel
                Case ChannelKind.File
                    Return If(c.Ended, 0, c.Peak)
                Case ChannelKind.Split
                    Return Level(c.Source, depth + 1)
                Case Else
                    Dim loudest As Double = 0
                    For Each s In c.Sources
                        Dim source As Channel = Find(s)
                        If source IsNot Nothing Then loudest = Math.Max(loudest, Level(s, depth + 1) * source.Volume)
                    Next
                    Return CInt(Math.Min(32768, loudest))
            End Select
        End SyncLock
    End Function

    Public Function IsPlaying(handle As Integer) As Boolean
        SyncLock Lock
            Dim c As Channel = Find(handle)
            Return c IsNot Nothing AndAlso c.Playing
        End SyncLock
    End Function

    Public Function SetSync(handle As Integer, type As BASSSync, proc As SYNCPROC, user As IntPtr) As Integer
        SyncLock Lock
            Dim c As Channel = Find(handle)
            If c Is Nothing Then Return Fail(Of Integer)(BASSError.BASS_ERROR_HANDLE)
            Dim s As New SyncEntry With {.Handle = NewHandle(), .Type = type, .Proc = proc, .User = user}
            c.Syncs.Add(s)
            _lastError = BASSError.BASS_OK
            Return s.Handle
        End SyncLock
    End Function

    Public Function RemoveSync(handle As Integer, sync As Integer) As Boolean
        SyncLock Lock
            Dim c As Channel = Find(handle)
            Return Ok(c IsNot Nothing AndAlso c.Syncs.RemoveAll(Function(s) s.Handle = sync) > 0)
        End SyncLock
    End Function

    ''' <summary>Every 20 ms: ends the slides and streams whose time is up and fires their syncs.</summary>
    Private Sub Tick(state As Object)
        Dim due As New List(Of Tuple(Of SyncEntry, Integer))
        SyncLock Lock
            For Each c In Channels.Values
                Dim kinds As New List(Of BASSSync)
                If c.FinishSlide() Then kinds.Add(BASSSync.BASS_SYNC_SLIDE)
                If c.FinishStream() Then kinds.Add(BASSSync.BASS_SYNC_END)
                For Each kind In kinds
                    ' Only slide and end syncs ever fire in this stub, whereas BASS also fires
                    ' position, stall and other sync types set on a channel.
                    For Each s In c.Syncs.Where(Function(x) (x.Type And &HFFFFFF) = kind).ToList()
                        due.Add(Tuple.Create(s, c.Handle))
                        If s.Type.HasFlag(BASSSync.BASS_SYNC_ONETIME) Then c.Syncs.Remove(s)
                    Next
                Next
            Next
        End SyncLock
        For Each d In due
            Try
                d.Item1.Proc?.Invoke(d.Item1.Handle, d.Item2, 0, d.Item1.User)
            Catch
                ' A callback's failure stays in the callback, as in BASS.
            End Try
        Next
    End Sub
End Module
