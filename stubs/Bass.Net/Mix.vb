' Stand-in for Un4seen BASS.NET's BassMix: mixers and splits as handle bookkeeping (see Engine.vb).
Namespace Un4seen.Bass.AddOn.Mix
    Public NotInheritable Class BassMix
        Public Shared Function BASS_Mixer_StreamCreate(freq As Integer, chans As Integer, flags As BASSFlag) As Integer
            Return Engine.Create(New Channel With {.Kind = ChannelKind.Mixer, .Freq = freq, .Chans = chans})
        End Function
        ''' <summary>
        ''' The flags are ignored here, whereas BassMix applies them to the source, for instance
        ''' adding it paused or downmixed.
        ''' </summary>
        Public Shared Function BASS_Mixer_StreamAddChannel(mixer As Integer, channel As Integer, flags As BASSFlag) As Boolean
            SyncLock Engine.Lock
                Dim m As Channel = Engine.Find(mixer)
                If m Is Nothing OrElse m.Kind <> ChannelKind.Mixer OrElse Engine.Find(channel) Is Nothing Then Return Engine.Ok(False)
                If Not m.Sources.Contains(channel) Then m.Sources.Add(channel)
                Return Engine.Ok(True)
            End SyncLock
        End Function
        Public Shared Function BASS_Mixer_ChannelRemove(channel As Integer) As Boolean
            Dim removed As Boolean
            SyncLock Engine.Lock
                removed = Engine.RemoveSource(channel)
            End SyncLock
            Return Engine.Ok(removed)
        End Function
        Public Shared Function BASS_Mixer_ChannelPlay(channel As Integer) As Boolean
            Return Engine.WithChannel(channel, Sub(c)
                                               End Sub)
        End Function
        Public Shared Function BASS_Split_StreamCreate(channel As Integer, flags As BASSFlag, chanmap As Integer()) As Integer
            Dim source As Channel = Engine.Find(channel)
            If source Is Nothing Then Return Engine.Fail(Of Integer)(BASSError.BASS_ERROR_HANDLE)
            Return Engine.Create(New Channel With {.Kind = ChannelKind.Split, .Source = channel, .Freq = source.Freq, .Chans = source.Chans})
        End Function
    End Class
End Namespace
