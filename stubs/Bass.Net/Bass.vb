' Stand-in for Un4seen BASS.NET (namespace Un4seen.Bass): devices are a fixed list that capture
' silence in real time; channels, mixers and splits are handle bookkeeping with real timing (see
' Engine.vb). Written from the program's own calls and BASS's public documentation; see README.
Imports System.Runtime.InteropServices

Namespace Un4seen.Bass

    <Flags> Public Enum BASSFlag
        BASS_DEFAULT = 0
        BASS_SAMPLE_LOOP = 4
        BASS_SAMPLE_SOFTWARE = &H10
        BASS_SAMPLE_FLOAT = &H100
        BASS_MIXER_LIMIT = &H4000
        BASS_STREAM_DECODE = &H200000
        BASS_MIXER_DOWNMIX = &H400000
    End Enum

    <Flags> Public Enum BASSSync
        BASS_SYNC_END = 2
        BASS_SYNC_SLIDE = 5
        BASS_SYNC_MIXTIME = &H40000000
        BASS_SYNC_ONETIME = &H80000000
    End Enum

    Public Enum BASSAttribute
        BASS_ATTRIB_FREQ = 1
        BASS_ATTRIB_VOL = 2
    End Enum

    Public Enum BASSError
        BASS_ERROR_UNKNOWN = -1
        BASS_OK = 0
        BASS_ERROR_FILEOPEN = 2
        BASS_ERROR_HANDLE = 5
        BASS_ERROR_ALREADY = 14
        BASS_ERROR_ILLPARAM = 20
        BASS_ERROR_CREATE = 33
        BASS_ERROR_NOTAVAIL = 37
        BASS_ERROR_TIMEOUT = 40
        BASS_ERROR_BUSY = 46
        BASS_ERROR_CAST_DENIED = 2100
    End Enum

    Public Enum BASSActive
        BASS_ACTIVE_STOPPED = 0
        BASS_ACTIVE_PLAYING = 1
        BASS_ACTIVE_PAUSED = 3
    End Enum

    <Flags> Public Enum BASSInit
        BASS_DEVICE_DEFAULT = 0
        BASS_DEVICE_DSOUND = &H40000
    End Enum

    Public Enum BASSConfig
        BASS_CONFIG_BUFFER = 0
        BASS_CONFIG_REC_LOOPBACK = 28
    End Enum

    <Flags> Public Enum BASSInput
        BASS_INPUT_ON = &H20000
    End Enum

    Public Delegate Sub SYNCPROC(handle As Integer, channel As Integer, data As Integer, user As IntPtr)
    Public Delegate Sub DSPPROC(handle As Integer, channel As Integer, buffer As IntPtr, length As Integer, user As IntPtr)
    Public Delegate Function STREAMPROC(handle As Integer, buffer As IntPtr, length As Integer, user As IntPtr) As Integer
    Public Delegate Function RECORDPROC(handle As Integer, buffer As IntPtr, length As Integer, user As IntPtr) As Boolean

    Public Class BASS_DEVICEINFO
        Public name As String
        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class

    Public NotInheritable Class BassNet
        ''' <summary>Stores nothing and checks nothing.</summary>
        Public Shared Sub Registration(email As String, key As String)
        End Sub
    End Class

    Public NotInheritable Class Bass
        Private Shared ReadOnly OutputNames As String() = {"No sound", "Default (stand-in)", "Speakers (stand-in)"}
        Private Shared ReadOnly RecordNames As String() = {"Line In (stand-in)", "Microphone (stand-in)"}

        ''' <summary>The level (0..32768) the stand-in's capture delivers; only a test sets it.</summary>
        Public Shared Property StandInCaptureLevel As Integer
            Get
                Return Engine.CaptureLevel
            End Get
            Set(value As Integer)
                Engine.CaptureLevel = value
            End Set
        End Property

        Public Shared Function BASS_Init(device As Integer, freq As Integer, flags As BASSInit, win As IntPtr) As Boolean
            ' Device -1 fails here, whereas BASS takes it as the default output device. freq,
            ' flags and win are ignored, and a second call does not fail with BASS_ERROR_ALREADY
            ' as it would in BASS.
            Return Engine.Ok(device >= 0 AndAlso device < OutputNames.Length)
        End Function
        Public Shared Function BASS_Free() As Boolean
            Engine.FreeAll()
            Return Engine.Ok(True)
        End Function
        Public Shared Function BASS_SetDevice(device As Integer) As Boolean
            Return Engine.Ok(device >= 0 AndAlso device < OutputNames.Length)
        End Function
        Public Shared Function BASS_SetConfig(config As BASSConfig, value As Object) As Boolean
            ' The setting is discarded and the call always succeeds, whereas BASS applies it.
            Return Engine.Ok(True)
        End Function
        Public Shared Function BASS_GetDeviceCount() As Integer
            Return OutputNames.Length
        End Function
        Public Shared Function BASS_GetDeviceInfo(device As Integer) As BASS_DEVICEINFO
            If device < 0 OrElse device >= OutputNames.Length Then Return Nothing
            Return New BASS_DEVICEINFO With {.name = OutputNames(device)}
        End Function
        Public Shared Function BASS_GetDeviceInfos() As BASS_DEVICEINFO()
            Return Enumerable.Range(0, OutputNames.Length).Select(Function(i) BASS_GetDeviceInfo(i)).ToArray()
        End Function
        Public Shared Function BASS_RecordInit(device As Integer) As Boolean
            Return Engine.Ok(device >= -1 AndAlso device < RecordNames.Length)
        End Function
        Public Shared Function BASS_RecordSetDevice(device As Integer) As Boolean
            Return BASS_RecordInit(device)
        End Function
        Public Shared Function BASS_RecordSetInput(input As Integer, flags As BASSInput, volume As Single) As Boolean
            Return Engine.Ok(True)
        End Function
        Public Shared Function BASS_RecordGetDeviceCount() As Integer
            Return RecordNames.Length
        End Function
        Public Shared Function BASS_RecordGetDeviceInfo(device As Integer) As BASS_DEVICEINFO
            If device < 0 OrElse device >= RecordNames.Length Then Return Nothing
            Return New BASS_DEVICEINFO With {.name = RecordNames(device)}
        End Function
        ''' <summary>Starts the capture: a channel that carries silence, or the test's level, in real time.</summary>
        Public Shared Function BASS_RecordStart(freq As Integer, chans As Integer, flags As BASSFlag, proc As RECORDPROC, user As IntPtr) As Integer
            ' proc is never called, so no captured data reaches the program; BASS hands each
            ' captured block to the RECORDPROC.
            Return Engine.Create(New Channel With {.Kind = ChannelKind.Record, .Freq = freq, .Chans = chans, .Playing = True})
        End Function
        Public Shared Function BASS_RecordFree() As Boolean
            Engine.FreeKind(ChannelKind.Record)
            Return Engine.Ok(True)
        End Function

        ''' <summary>A WAV file (or one ffprobe can time) plays for its length; a missing file gives 0.</summary>
        Public Shared Function BASS_StreamCreateFile(file As String, offset As Long, length As Long, flags As BASSFlag) As Integer
            ' offset and length are ignored and the whole file is read, whereas BASS streams only
            ' the part they select.
            If Not IO.File.Exists(file) Then Return Engine.Fail(Of Integer)(BASSError.BASS_ERROR_FILEOPEN)
            Dim c As Channel = Channel.FromAudio(IO.File.ReadAllBytes(file), file)
            c.Looping = flags.HasFlag(BASSFlag.BASS_SAMPLE_LOOP)
            Return Engine.Create(c)
        End Function
        Public Shared Function BASS_StreamCreateFile(memory As IntPtr, offset As Long, length As Long, flags As BASSFlag) As Integer
            ' offset is ignored and the block is copied at once, whereas BASS reads the memory in
            ' place while the stream plays.
            Dim data(CInt(length) - 1) As Byte
            Marshal.Copy(memory, data, 0, CInt(length))
            Dim c As Channel = Channel.FromAudio(data, Nothing)
            c.Looping = flags.HasFlag(BASSFlag.BASS_SAMPLE_LOOP)
            Return Engine.Create(c)
        End Function
        Public Shared Function BASS_StreamFree(handle As Integer) As Boolean
            Return Engine.Free(handle)
        End Function
        Public Shared Function BASS_ChannelPlay(handle As Integer, restart As Boolean) As Boolean
            ' restart is ignored; BASS plays from the start when it is true.
            Return Engine.WithChannel(handle, Sub(c) c.Playing = True)
        End Function
        Public Shared Function BASS_ChannelStop(handle As Integer) As Boolean
            Return Engine.WithChannel(handle, Sub(c) c.Playing = False)
        End Function
        Public Shared Function BASS_ChannelSetAttribute(handle As Integer, attribute As BASSAttribute, value As Single) As Boolean
            Return Engine.WithChannel(handle, Sub(c) c.SetAttribute(attribute, value))
        End Function
        Public Shared Function BASS_ChannelSlideAttribute(handle As Integer, attribute As BASSAttribute, value As Single, time As Integer) As Boolean
            Return Engine.WithChannel(handle, Sub(c) c.Slide(attribute, value, time))
        End Function
        Public Shared Function BASS_ChannelIsSliding(handle As Integer, attribute As BASSAttribute) As Boolean
            Dim sliding As Boolean
            Engine.WithChannel(handle, Sub(c) sliding = c.IsSliding(attribute))
            Return sliding
        End Function
        Public Shared Function BASS_ChannelSetSync(handle As Integer, type As BASSSync, param As Long, proc As SYNCPROC, user As IntPtr) As Integer
            Return Engine.SetSync(handle, type, proc, user)
        End Function
        Public Shared Function BASS_ChannelRemoveSync(handle As Integer, sync As Integer) As Boolean
            Return Engine.RemoveSync(handle, sync)
        End Function
        Public Shared Function BASS_ChannelFlags(handle As Integer, flags As BASSFlag, mask As BASSFlag) As BASSFlag
            ' Only the loop flag is set and reported, and an unknown handle gives BASS_DEFAULT;
            ' BASS returns all the channel's flags, or -1 on error.
            Dim result As BASSFlag
            Engine.WithChannel(handle, Sub(c)
                                           If mask.HasFlag(BASSFlag.BASS_SAMPLE_LOOP) Then c.Looping = flags.HasFlag(BASSFlag.BASS_SAMPLE_LOOP)
                                           result = If(c.Looping, BASSFlag.BASS_SAMPLE_LOOP, BASSFlag.BASS_DEFAULT)
                                       End Sub)
            Return result
        End Function
        Public Shared Function BASS_ErrorGetCode() As BASSError
            Return Engine.LastError
        End Function
    End Class

End Namespace
