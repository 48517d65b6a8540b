' Stand-in for Un4seen BASS.NET's device add-ons (WASAPI, ASIO, Winamp DSP): Windows host code, so
' a fixed device list and bookkeeping; each handler's OutputChannel carries the stand-in capture.
Imports Un4seen.Bass

Namespace Un4seen.BassWasapi
    Public Class BASS_WASAPI_DEVICEINFO
        Public name As String
        Public IsEnabled As Boolean = True
        Public IsInput As Boolean
        Public IsLoopback As Boolean
        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class

    Public NotInheritable Class BassWasapi
        Private Shared ReadOnly Devices As BASS_WASAPI_DEVICEINFO() = {
            New BASS_WASAPI_DEVICEINFO With {.name = "Speakers (stand-in)", .IsInput = True, .IsLoopback = True},
            New BASS_WASAPI_DEVICEINFO With {.name = "Microphone (stand-in)", .IsInput = True}}
        Public Shared Function BASS_WASAPI_GetDeviceCount() As Integer
            Return Devices.Length
        End Function
        Public Shared Function BASS_WASAPI_GetDeviceInfo(device As Integer) As BASS_WASAPI_DEVICEINFO
            Return If(device >= 0 AndAlso device < Devices.Length, Devices(device), Nothing)
        End Function
    End Class

    Public Class BassWasapiHandler
        Implements IDisposable
        Public Sub New(device As Integer, exclusive As Boolean, freq As Integer, chans As Integer, buffer As Single, period As Single)
            ' Only freq is kept; device, exclusive, chans, buffer and period have no effect.
            SampleRate = freq
        End Sub
        Public ReadOnly Property SampleRate As Integer
        Public Property DeviceMute As Boolean
        Public ReadOnly Property OutputChannel As Integer
        Public Function Init(Optional exclusive As Boolean = False) As Boolean
            Return True
        End Function
        Public Function SetFullDuplex(bassDevice As Integer, flags As BASSFlag, buffered As Boolean) As Boolean
            ' bassDevice and buffered are ignored; the output channel is a new capture channel
            ' that carries the capture level.
            _OutputChannel = Un4seen.Bass.Bass.BASS_RecordStart(SampleRate, 2, flags, Nothing, IntPtr.Zero)
            Return True
        End Function
        Public Function AddOutputSource(channel As Integer, flags As BASSFlag) As Boolean
            ' The channel is only checked to exist and nothing is mixed to a device. Start, Stop
            ' and Pause below also do nothing and return True.
            Return Engine.Find(channel) IsNot Nothing
        End Function
        Public Function Start() As Boolean
            Return True
        End Function
        Public Function [Stop]() As Boolean
            Return True
        End Function
        Public Function Pause(paused As Boolean) As Boolean
            Return True
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            Un4seen.Bass.Bass.BASS_StreamFree(_OutputChannel)
        End Sub
    End Class
End Namespace

Namespace Un4seen.BassAsio
    <Flags> Public Enum BASSASIOInit
        BASS_ASIO_DEFAULT = 0
        BASS_ASIO_THREAD = 1
    End Enum

    Public Enum BASSASIOFormat
        BASS_ASIO_FORMAT_16BIT = 16
        BASS_ASIO_FORMAT_FLOAT = 19
    End Enum

    Public Delegate Function ASIOPROC(input As Boolean, channel As Integer, buffer As IntPtr, length As Integer, user As IntPtr) As Integer

    Public Class BASS_ASIO_DEVICEINFO
        Public name As String
        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class

    Public Class BASS_ASIO_CHANNELINFO
        Public name As String
        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class

    Public NotInheritable Class BassAsio
        Public Shared Function BASS_ASIO_Init(device As Integer, flags As BASSASIOInit) As Boolean
            ' Only device 0 exists here, and flags are ignored.
            Return device = 0
        End Function
        Public Shared Function BASS_ASIO_SetDevice(device As Integer) As Boolean
            Return device = 0
        End Function
        Public Shared Function BASS_ASIO_Free() As Boolean
            Return True
        End Function
        Public Shared Function BASS_ASIO_GetDeviceInfo(device As Integer) As BASS_ASIO_DEVICEINFO
            Return If(device = 0, New BASS_ASIO_DEVICEINFO With {.name = "ASIO (stand-in)"}, Nothing)
        End Function
        Public Shared Function BASS_ASIO_ChannelGetInfo(input As Boolean, channel As Integer, info As BASS_ASIO_CHANNELINFO) As Boolean
            ' Every device offers exactly two input and two output channels here.
            If channel < 0 OrElse channel > 1 Then Return False
            info.name = If(input, "Input ", "Output ") & (channel + 1)
            Return True
        End Function
        Public Shared Function BASS_ASIO_ChannelEnable(input As Boolean, channel As Integer, proc As ASIOPROC, user As IntPtr) As Boolean
            Return channel >= 0 AndAlso channel <= 1
        End Function
        Public Shared Function BASS_ASIO_ChannelJoin(input As Boolean, channel As Integer, channel2 As Integer) As Boolean
            Return channel >= 0 AndAlso channel <= 1
        End Function
    End Class

    Public Class BassAsioHandler
        Implements IDisposable
        Public Sub New(input As Boolean, device As Integer, channel As Integer, numchans As Integer, format As BASSASIOFormat, Optional samplerate As Double = -1)
            Me.SampleRate = If(samplerate > 0, samplerate, 48000)
        End Sub
        Public ReadOnly Property SampleRate As Double
        Public ReadOnly Property OutputChannel As Integer
        Public Function SetFullDuplex(bassDevice As Integer, flags As BASSFlag, buffered As Boolean) As Boolean
            _OutputChannel = Un4seen.Bass.Bass.BASS_RecordStart(CInt(SampleRate), 2, flags, Nothing, IntPtr.Zero)
            Return True
        End Function
        Public Function AssignOutputChannel(channel As Integer) As Boolean
            Return Engine.Find(channel) IsNot Nothing
        End Function
        Public Function Start(Optional buflen As Integer = 0, Optional threads As Integer = 0) As Boolean
            Return True
        End Function
        Public Function [Stop]() As Boolean
            Return True
        End Function
        Public Function Pause(paused As Boolean) As Boolean
            Return True
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            Un4seen.Bass.Bass.BASS_StreamFree(_OutputChannel)
        End Sub
    End Class
End Namespace

Namespace Un4seen.Bass.AddOn.WaDsp
    Public NotInheritable Class BassWaDsp
        Public Shared Function BASS_WADSP_Init(hwnd As IntPtr) As Boolean
            Return True
        End Function
    End Class
End Namespace
