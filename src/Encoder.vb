' Captures live audio through BASS from a DirectSound, WASAPI or ASIO input, routes it through
' decode mixers and split streams, and pipes a copy into a command-line encoder (lame, ffmpeg,
' oggenc2 or opusenc). BASSenc then sends the encoder output to a Shoutcast or Icecast server, or
' serves it from its own built-in server. StartMonitoring opens the device and sets RChan and
' DecodeMixer; StartCasting either calls it or adopts a mixer handle supplied by the caller, then
' builds CastingMixer and the encoder on top. Aux, emergency and test-tone files are mixed in by
' adding split streams to both DecodeMixer and the no-DSP mixer kept in AppHelpers, with volume
' slides ducking the live input. Background workers and timers poll meter levels for silence, a
' text file for titles, the server for listener counts and the encoder for reconnection, all
' sharing the plain integer handle fields below.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports AppHost
Imports Newtonsoft.Json
Imports Un4seen.Bass
Imports Un4seen.Bass.AddOn.Enc
Imports Un4seen.Bass.AddOn.Mix
Imports Un4seen.Bass.Misc
Imports Un4seen.BassAsio
Imports Un4seen.BassWasapi

Public Class Encoder
    Implements IDisposable

    ' Bass Variables - Main
    Dim toneHandle As GCHandle
    ''' <summary>
    ''' Handle of the live input channel, set by StartMonitoring from the record stream or the
    ''' WASAPI or ASIO handler's output. Every ducking and restoring volume slide targets it, and
    ''' PrimaryVUMeter measures it.
    ''' </summary>
    Public RChan As Integer = 0
    Dim TestToneChan As Integer = 0
    ''' <summary>
    ''' Main mixer the input and every injected file are added to. StartMonitoring creates it;
    ''' StartCasting and StartTestTone may instead take a handle from the caller or from
    ''' AppHelpers.MixerChannel.
    ''' </summary>
    Dim DecodeMixer As Integer = 0
    Dim LineinMixer As Integer = 0
    Dim TempMicMixer As Integer = 0
    Dim MicMixer As Integer = 0
    Dim CommercialMixer As Integer = 0
    Dim TestToneMixer As Integer = 0
    Dim CurrentVideoMixer As Integer = 0
    ''' <summary>
    ''' Mixer running at the cast Frequency and Channels whose output the encoder consumes.
    ''' StartCasting frees and rebuilds it on every call, and StopCasting frees it.
    ''' </summary>
    Public CastingMixer As Integer = 0
    ''' <summary>
    ''' Split stream of DecodeMixer, or of the no-DSP mixer when BypassDSP is set, that feeds
    ''' CastingMixer. It is freed after CastingMixer so the mixer never holds a freed source.
    ''' </summary>
    Dim EncoderSourceMixer As Integer = 0
    ''' <summary>
    ''' Playing mixer fed by a split of DecodeMixer. SecondaryVUMeter reads it to produce
    ''' RecordLevel values.
    ''' </summary>
    Public LevelMixer As Integer = 0
    Dim LevelSourceMixer As Integer = 0
    ''' <summary>
    ''' Decode stream of the looping emergency file; 0 when none is playing. The ducking code slides
    ''' its volume alongside RChan.
    ''' </summary>
    Dim EmergencyMixer As Integer = 0
    ''' <summary>
    ''' Decode stream of the aux file started by PlayAnyFile; 0 when none is playing.
    ''' </summary>
    Dim AnyFileMixer As Integer = 0
    Dim RecordChannel As Integer = 0
    ''' <summary>
    ''' BASSenc encoder handle; 0 means no encoder exists. StartCasting, StopCasting, SetTitle and
    ''' the stats code all read or replace it.
    ''' </summary>
    Dim CastEncoder As Integer = 0
    Public EncoderLog As Integer = 0
    ''' <summary>
    ''' Becomes True once silence has been reported for the current quiet spell, so SilenceDetect
    ''' raises each transition once. It is cleared when audio returns, when a cast starts and when
    ''' the emergency file stops.
    ''' </summary>
    Dim bCheckedSilence As Boolean = False
    Dim bAsioMode As Boolean = True
    Dim AnyFadeSync As Integer = 0
    Dim EmergencyFadeSync As Integer = 0
    Dim EmergencyStopSync As Integer = 0
    Dim AnyFileSync As Integer = 0
    ''' <summary>
    ''' Set to 1 for the duration of StartCasting. While it is set, IsActive reports False and
    ''' StopCasting waits.
    ''' </summary>
    Dim CastStarting As Integer = 0
    Dim bStoppingEmerg As Boolean = False
    Dim bStoppingAnyFile As Boolean = False
    ''' <summary>
    ''' Nonzero while a cast is wanted. The connection worker and the meta-file worker exit their
    ''' loops once StopCasting sets it back to 0.
    ''' </summary>
    Public CastingStatus As Integer = 0
    ''' <summary>
    ''' Moment after which silence is declared if no tick has seen a level above SilenceThreshold.
    ''' Each loud tick pushes it _SilenceLength seconds ahead.
    ''' </summary>
    Dim SilenceDeadline As Date

    ' Aux file, emergency file and test tone decode sources
    Dim AnyFileChans As Integer() = New Integer(1) {}
    ''' <summary>
    ''' Each two-element array holds the split streams of one source: index 0 is added to
    ''' DecodeMixer and index 1 to AppHelpers.MixerChannelNoDsp. This lets one file feed both the
    ''' DSP and the bypass paths.
    ''' </summary>
    Dim EmergencyChans As Integer() = New Integer(1) {}
    Dim TestToneChans As Integer() = New Integer(1) {}

    ' Stream Variables
    Dim bToneDSP As DSPPROC
    Dim tonefile As STREAMPROC
    Dim recproc As RECORDPROC
    ''' <summary>
    ''' Callback delegates are created once in New and kept in fields so the garbage collector
    ''' cannot reclaim them while BASS still holds their native pointers. DisposeProc clears them
    ''' only after BASS_Free.
    ''' </summary>
    Dim encodeProc As ENCODEPROC
    Dim gainSync As SYNCPROC
    Dim stallSync As SYNCPROC
    Dim encNotify As ENCODENOTIFYPROC
    Dim encNotifyLog As ENCODENOTIFYPROC

    ''' <summary>
    ''' Seconds of continuous low level needed before silence is declared. With the default of 5,
    ''' five quiet seconds trigger SilenceDetect.
    ''' </summary>
    Public _SilenceLength As Integer = 5
    ''' <summary>
    ''' Larger of the left and right levels from PrimaryVUMeter. bkgLevelUpdate writes it every 80
    ''' ms, and tmrLevel_Tick and SilenceDetect compare it with SilenceThreshold.
    ''' </summary>
    Dim mCastingLevel As Integer = 0
    Public _MetaFile As String = ""
    ''' <summary>
    ''' Last write time of the meta file whose contents were already sent. Resetting it to midnight
    ''' makes the next poll resend the file even when it has not changed.
    ''' </summary>
    Dim tdMetaFile As Date = #12:00:00 AM#
    Public _LoggingFilename As String = ""
    Dim LoggingCounter As Integer = 0
    Public _LogPath As String = ""
    ''' <summary>
    ''' Hour in which TriggerLogging last ran. The initial -1 makes the first tmrLogging tick
    ''' trigger it.
    ''' </summary>
    Dim LogHrLast As Integer = -1
    Dim WriteLogLastRunTime As Date = #12:00:00 AM#
    ''' <summary>
    ''' Server address resolved when the cast connected. bkgCheckConnection compares it with a fresh
    ''' lookup when CheckIpEnable is set.
    ''' </summary>
    Dim LastWebserverIP As String = ""

    'Server Settings
    Public Frequency As Integer = 44100
    ''' <summary>
    ''' When True, the connection worker re-resolves the server host every 5 seconds and reconnects
    ''' if the address changes.
    ''' </summary>
    Public CheckIpEnable As Boolean
    Public LogFrequency As Integer = 44100
    Public Channels As Integer = 2
    Public LogChannels As Integer = 2
    ''' <summary>
    ''' Kilobits per second. It goes into the encoder command line and into BASS_Encode_CastInit,
    ''' and for HE-AAC it also selects the cutoff and the profile.
    ''' </summary>
    Public Bitrate As Integer = 128
    Public LogBitrate As Integer = 128
    Public Bits As Integer = 16
    Public LogBits As Integer = 16
    Public Name As String = ""
    Public Genre As String = ""
    Public Description As String = ""
    Public StreamURL As String = ""
    Public Username As String = ""
    Public Password As String = ""
    Public WebURL As String = ""
    Public IsPublic As Boolean = False
    Public CastAs As _CastAs = _CastAs.MP3
    Public DeviceType As _DeviceType = _DeviceType.DirectSound
    Public DeviceIndex As Integer = -1
    ''' <summary>
    ''' First and second ASIO input channels. When both are equal the ASIO handler is opened with
    ''' one channel; otherwise the second is joined to the first.
    ''' </summary>
    Public ASIOChannel1 As Integer = 0
    Public ASIOChannel2 As Integer = 1
    Public Devices As New Dictionary(Of Integer, String)
    Public InputDeviceIndex As Integer = -1
    Public ASIOChannels As New Dictionary(Of Integer, String)
    Public DSPFilename As String = ""
    Public UseDSP As Boolean = True
    Public SilenceDetection As Boolean = False
    ''' <summary>
    ''' Compared with mCastingLevel, the peak meter reading. Readings at or below this value count
    ''' as silence.
    ''' </summary>
    Public SilenceThreshold As Integer = 250
    Public LoggingSegmentLength As Integer = 10
    Public LogWhenCasting As Boolean = False
    Public EmergencyFile As String = ""
    Public OnSilenceEmergencyFile As Boolean = False
    Public OnSilenceEmail As Boolean = False
    Public LogToFileType As _LogAs
    ''' <summary>
    ''' Seven days by 24 hours of flags. GetLogSchedule and SetLogSchedule store it as a
    ''' 168-character string in day-major order.
    ''' </summary>
    Public LogSchedule(6, 23) As Boolean
    Public OverallMixLevel As Integer = 0
    Public DontSendMeta As Boolean = False
    Public MonitorLevels As Boolean = False
    Public ServerType As _ServerType = _ServerType.ShoutCastV2
    Private _MetaOverride As String = ""
    Public EncodersRunning As Boolean = False
    Public StartAtStartup As Boolean = False
    Public StatsPassword As String = ""
    Public StatsStreamURL As String = ""
    Public StatsServerType As Integer = 0 '0 - Shoutcast, 1 - IceCast
    Public StatsType As Integer = 0 ' 0 - Display, 1 - Get and store
    Public Delaymeta As Boolean = False
    ''' <summary>
    ''' Milliseconds a title waits in tmrDelayList before it is sent, used only when Delaymeta is
    ''' True.
    ''' </summary>
    Public DelayMetaMS As Double = 0
    ''' <summary>
    ''' When True, the encoder source is split from AppHelpers.MixerChannelNoDsp instead of
    ''' DecodeMixer.
    ''' </summary>
    Public BypassDSP As Boolean = False

    Dim CastingMixerNoDSP As Integer = 0
    Dim VideoMixer As Integer = 0
    Dim AudioMixer As Integer = 0
    Dim AutoMetering As Integer = 0
    Dim MicMetering As Integer = 0

    ''' <summary>
    ''' Replaced in StartMonitoringLevels with a meter on RChan. Its larger channel level drives
    ''' silence detection.
    ''' </summary>
    Dim PrimaryVUMeter As New DSP_PeakLevelMeter() ' the DSP method
    ''' <summary>
    ''' Replaced in StartMonitoringLevels with a meter on LevelMixer. Its levels become RecordLevel
    ''' events.
    ''' </summary>
    Dim SecondaryVUMeter As New DSP_PeakLevelMeter() ' the DSP method

    Public AutoReconnect As Boolean = True

    ''' <summary>
    ''' Only the handler matching DeviceType is created. StartMonitoring stops and disposes both
    ''' before it reopens the device.
    ''' </summary>
    Dim wb As BassWasapiHandler
    Dim bp As BassAsioHandler
    ''' <summary>
    ''' Set from AppHelpers.SampleRate when StartCasting is given an existing mixer.
    ''' </summary>
    Dim MixerSampleRate As Integer = 0
    Dim ColourBase As Integer = 0

    ' Recording Display
    Public WinHandle As Integer = 0

    ''' <summary>
    ''' Checks AppHelpers.SampleToneDue every 9 seconds and plays the test tone when it returns
    ''' True.
    ''' </summary>
    Private WithEvents bkgSample As New BackgroundWorker
    ''' <summary>
    ''' Polls every 5 seconds while casting and restarts the cast when the encoder stops or the
    ''' server address changes.
    ''' </summary>
    Private WithEvents bkgCheckConnection As New BackgroundWorker
    ''' <summary>
    ''' Runs every 25 ms to drive the silence deadline logic.
    ''' </summary>
    Private WithEvents tmrLevel As New Timer
    Private WithEvents bkgMetaFile As New BackgroundWorker
    Public WithEvents tmrLogging As New Timer
    ''' <summary>
    ''' Titles waiting to be sent, keyed by the time they are due. Keys must be unique, because
    ''' Dictionary.Add raises on a duplicate DateTime.
    ''' </summary>
    Private tmrDelayList As New Dictionary(Of DateTime, String)
    ''' <summary>
    ''' Runs every 25 ms and sends titles whose due time has passed.
    ''' </summary>
    Private WithEvents tmrMetaDelay As New Timer
    ''' <summary>
    ''' Fetches listener statistics every 30 seconds from construction until DisposeProc cancels it.
    ''' </summary>
    Private WithEvents bkgStats As New BackgroundWorker
    Private WithEvents tmrLevelUpdate As New Timer
    ''' <summary>
    ''' Samples both meters every 80 ms and reports the levels back to the creating thread.
    ''' </summary>
    Private WithEvents bkgLevelUpdate As New BackgroundWorker

    ''' <summary>
    ''' One-time slide syncs that fire when a fade reaches its target, so the faded stream is freed
    ''' afterwards.
    ''' </summary>
    Dim EmergencyFileSyncProc As SYNCPROC
    Dim AnyFileSyncProc As SYNCPROC

    Dim bDisposed As Boolean

    ''' <summary>
    ''' Raised with the secondary meter's levels on every report, and with 0, 0 when casting stops.
    ''' </summary>
    Public Event RecordLevel(ByRef LeftLevel As Integer, ByRef RightLevel As Integer)
    Public Event EncodeLevel(ByRef LeftLevel As Integer, ByRef RightLevel As Integer)
    Public Event EncoderEvent(ByRef Status As Integer)
    Public Event EncoderLogEvent(ByRef Status As Integer)
    Public Enum _Silence
        SoundDetected = 0
        SilenceDetected = 1
    End Enum
    ''' <summary>
    ''' Raised once for each transition between silence and sound, after the matching message.
    ''' </summary>
    Public Event SilenceEvent(ByRef Status As _Silence)
    Public Structure _Stats
        Public CurrentListeners As Integer
        Public PeakListeners As Integer
    End Structure
    ''' <summary>
    ''' Raised every 30 seconds with listener counts, or with zeros when AppHelpers.DisplayOnAir is
    ''' False.
    ''' </summary>
    Public Event GotStats(ByRef Stats As _Stats)
    Public Event Message(ByRef Message As String)

    Public Event EmergencyFileStarted()
    Public Event EmergencyFileStopped()
    Public Event AnyFileStarted()
    Public Event AnyFileStopped()

    ''' <summary>
    ''' Selects the external encoder command in StartCasting. OGG and OPUS are both announced to the
    ''' server with the Ogg content type.
    ''' </summary>
    Public Enum _CastAs
        MP3 = 0
        AAC = 1
        AAC_HE = 2
        OGG = 3
        OPUS = 4
    End Enum
    Public Enum _LogAs
        MP3 = 0
        AAC = 1
        OGG = 2
        OPUS = 3
        WAV = 4
    End Enum
    Public Enum _DeviceType
        DirectSound = 0
        WASAPI = 1
        ASIO = 2
    End Enum
    Public Enum _ServerType
        ShoutCastV1 = 0
        ShoutCastV2 = 1
        IceCast = 2
    End Enum

    ''' <summary>
    ''' Stores the title and sends it straight away through SetTitle, which queues it instead when
    ''' Delaymeta is set.
    ''' </summary>
    Public Property MetaOverride As String
        Get
            Return _MetaOverride
        End Get
        Set(value As String)
            ' Outside debug mode, runtime errors jump to Catch_Exception, which records them
            ' through AppHelpers.LogError. In debug mode errors propagate to the caller. The same
            ' pattern appears throughout the class.
            If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
            _MetaOverride = value
            SetTitle(value)
Catch_Exception:
            AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
        End Set
    End Property

    ''' <summary>
    ''' MemberwiseClone copies fields as they are, so the copy shares the same BASS handle numbers,
    ''' handlers, workers, timers and dictionaries with the original.
    ''' </summary>
    Public Function ShallowCopy() As Encoder
        Return DirectCast(Me.MemberwiseClone(), Encoder)
    End Function

    ''' <summary>
    ''' Slide sync set by FadeEmergencyFile. When the two-second fade to zero ends, the emergency
    ''' stream is freed.
    ''' </summary>
    Private Sub EmergencyFileMixer_sync(Handle As Integer, channel As Integer, data As Integer, user As IntPtr)
        StopEmergencyFile()
    End Sub
    ''' <summary>
    ''' Slide sync set by FadeAnyFile. When the aux fade ends, the aux stream is freed.
    ''' </summary>
    Private Sub AnyFileMixer_sync(Handle As Integer, channel As Integer, data As Integer, user As IntPtr)
        StopAnyFile()
    End Sub

    Public ReadOnly Property EncoderHandle As Integer
        Get
            Return CastEncoder
        End Get
    End Property

    ''' <summary>
    ''' An untyped property backed by _SilenceLength. A new value only takes effect the next time
    ''' the deadline is pushed forward.
    ''' </summary>
    Public Property SilenceLength()
        Get
            Return _SilenceLength
        End Get
        Set(value)
            _SilenceLength = value
        End Set
    End Property

    Public Property MetaFile() As Object
        Get
            Return _MetaFile
        End Get
        Set(value As Object)
            _MetaFile = value
        End Set
    End Property

    ''' <summary>
    ''' Stored with a trailing backslash so a file name can be appended directly, for example
    ''' "C:\Logs" becomes "C:\Logs\". A path that already ends with one is left as it is.
    ''' </summary>
    Public Property LogPath() As Object
        Get
            Return _LogPath
        End Get
        Set(value As Object)
            _LogPath = value & IIf(Not value.ToString.Trim.EndsWith("\"), "\", "")
        End Set
    End Property

    ''' <summary>
    ''' Walks days 0 to 6 and, inside each, hours 0 to 23. CInt(True) is -1, so Math.Abs gives "1"
    ''' for an enabled hour and "0" for a disabled one. A fully enabled schedule returns 168 ones.
    ''' </summary>
    Public Function GetLogSchedule() As String
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        Dim strBits As String = ""
        For DayIndex As Integer = 0 To 6
            For HourIndex As Integer = 0 To 23
                strBits &= Math.Abs(CInt(LogSchedule(DayIndex, HourIndex)))
            Next
        Next
        Return strBits
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Function

    ''' <summary>
    ''' Reads the string in the same day-major order as GetLogSchedule, using 1-based GetChar, and
    ''' converts each "1" or "0" to a Boolean. A string shorter than 168 characters makes GetChar
    ''' raise once the position passes its end, which leaves the later slots unchanged.
    ''' </summary>
    Public Sub SetLogSchedule(ByVal Schedule As String)
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        Dim cnt As Integer = 1
        Dim tmp As String = Schedule
        For DayIndex As Integer = 0 To 6
            For HourIndex As Integer = 0 To 23
                LogSchedule(DayIndex, HourIndex) = GetChar(tmp, cnt).ToString
                cnt += 1
            Next
        Next
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Stops only the level worker and the level timers. bkgStats and tmrMetaDelay keep running
    ''' until DisposeProc.
    ''' </summary>
    Public Sub DisableTimers()
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        bkgLevelUpdate.CancelAsync()
        tmrLevelUpdate.Enabled = False
        tmrLevel.Enabled = False
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Private Function GetWebserverIP(ByVal URL As String) As String
        Dim AddressIP As String = ""
        Try
            URL = AppHelpers.EncodeURL(URL)
            URL = "http://" & URL.Replace("http://", "").Replace("https://", "")

            Dim wrq As New System.Uri(URL)
            AddressIP = System.Net.Dns.GetHostEntry(wrq.Host).AddressList(0).ToString()
        Catch ex As Exception
            AddressIP = "0.0.0.0"
        End Try
        Return AddressIP
    End Function

    ''' <summary>
    ''' Builds the callback delegates, configures the workers, starts the level and meta-delay
    ''' timers and the stats worker at once, and enables every hour of LogSchedule.
    ''' </summary>
    Public Sub New()
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        encNotify = New ENCODENOTIFYPROC(AddressOf DoSync)
        encNotifyLog = New ENCODENOTIFYPROC(AddressOf DoSyncLog)
        encodeProc = New ENCODEPROC(AddressOf DoEncode)
        recproc = New RECORDPROC(AddressOf DoRecord)
        EmergencyFileSyncProc = New SYNCPROC(AddressOf EmergencyFileMixer_sync)
        AnyFileSyncProc = New SYNCPROC(AddressOf AnyFileMixer_sync)
        gainSync = New SYNCPROC(AddressOf RestoreInputVolume)
        stallSync = New SYNCPROC(AddressOf OnSyncStalled)
        ' Starts the first silence window from construction time, so detection needs
        ' _SilenceLength quiet seconds before it can fire.
        SilenceDeadline = DateAndTime.Now.AddSeconds(_SilenceLength)
        bkgCheckConnection.WorkerReportsProgress = True
        bkgCheckConnection.WorkerSupportsCancellation = True
        bkgMetaFile.WorkerReportsProgress = True
        bkgMetaFile.WorkerSupportsCancellation = True
        bkgSample.WorkerReportsProgress = True
        bkgSample.WorkerSupportsCancellation = True
        tmrLevel.Interval = 25
        tmrLevel.Enabled = True
        tmrMetaDelay.Interval = 25
        tmrMetaDelay.Enabled = True
        bkgStats.WorkerSupportsCancellation = True
        bkgStats.WorkerReportsProgress = True
        ' The stats worker starts with the object rather than with a cast.
        ' GetStatsFromShoutcastIcecast returns zeros while CastEncoder is 0.
        bkgStats.RunWorkerAsync()
        bkgLevelUpdate.WorkerReportsProgress = True
        bkgLevelUpdate.WorkerSupportsCancellation = True
        For DayIndex As Integer = 0 To 6
            For HourIndex As Integer = 0 To 23
                LogSchedule(DayIndex, HourIndex) = True
            Next
        Next
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Rebuilds the level path: LevelMixer becomes a playing 44100 Hz stereo mixer fed by a new
    ''' split of DecodeMixer. The primary meter is rebound to RChan and the secondary to LevelMixer.
    ''' DecodeMixer and RChan must already be set, so StartMonitoring has to run first.
    ''' </summary>
    Public Sub StartMonitoringLevels()
        If LevelMixer <> 0 Then
            Un4seen.Bass.Bass.BASS_ChannelStop(LevelMixer)
            BassMix.BASS_Mixer_ChannelRemove(LevelMixer)
            Un4seen.Bass.Bass.BASS_StreamFree(LevelMixer)
            LevelMixer = 0
        End If
        If LevelSourceMixer <> 0 Then
            Un4seen.Bass.Bass.BASS_StreamFree(LevelSourceMixer)
            LevelSourceMixer = 0
        End If
        ' A split reads DecodeMixer without consuming it, so metering runs alongside the encoder's
        ' own split.
        LevelSourceMixer = BassMix.BASS_Split_StreamCreate(DecodeMixer, BASSFlag.BASS_STREAM_DECODE, Nothing)
        LevelMixer = BassMix.BASS_Mixer_StreamCreate(44100, 2, BASSFlag.BASS_DEFAULT)
        ' The playback rate attribute is set to 45000 on a mixer created at 44100.
        Un4seen.Bass.Bass.BASS_ChannelSetAttribute(LevelMixer, BASSAttribute.BASS_ATTRIB_FREQ, 45000)
        BassMix.BASS_Mixer_StreamAddChannel(LevelMixer, LevelSourceMixer, BASSFlag.BASS_MIXER_LIMIT)
        Un4seen.Bass.Bass.BASS_ChannelPlay(LevelMixer, False)

        ' The old meters are disposed before replacement so they stop processing the previous
        ' channels.
        PrimaryVUMeter.Dispose()
        PrimaryVUMeter = New DSP_PeakLevelMeter(RChan, 0)
        PrimaryVUMeter.CalcRMS = True
        PrimaryVUMeter.UpdateTime = 0.08F

        SecondaryVUMeter.Dispose()
        SecondaryVUMeter = New DSP_PeakLevelMeter(LevelMixer, 0)
        SecondaryVUMeter.CalcRMS = True
        SecondaryVUMeter.UpdateTime = 0.08F
        ' The worker is started only once; later calls just swap the meters it reads.
        If Not bkgLevelUpdate.IsBusy Then bkgLevelUpdate.RunWorkerAsync()
    End Sub

    Public Sub StartSampleTone()
        If Not bkgSample.IsBusy Then bkgSample.RunWorkerAsync()
    End Sub
    Public Sub StopSampleTone()
        ' A cancellation is requested only when the worker is running and none is already pending.
        If bkgSample.IsBusy And Not bkgSample.CancellationPending Then bkgSample.CancelAsync()
    End Sub

    ''' <summary>
    ''' Casting stops before anything else because the encoder feeds from mixers freed here; the
    ''' timers and the stats worker stop next. BASS_Free comes last since it releases every
    ''' remaining channel.
    ''' </summary>
    Public Sub DisposeProc()
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        StopCasting()
        DisableTimers()
        tmrMetaDelay.Enabled = False
        bkgStats.CancelAsync()
        ' The tone stream plays from pinned managed memory, so it is removed and freed before its
        ' GCHandle is released.
        If TestToneChan <> 0 Then
            StopSampleTone()
            BassMix.BASS_Mixer_ChannelRemove(TestToneChan)
            Un4seen.Bass.Bass.BASS_StreamFree(TestToneChan)
            toneHandle.Free()
            TestToneChan = 0
        End If

        ' Record, WASAPI and ASIO resources are released before BASS_Free, which frees any
        ' remaining BASS channels.
        Un4seen.Bass.Bass.BASS_RecordFree()
        If wb IsNot Nothing Then
            wb.Dispose()
        End If
        If bp IsNot Nothing Then
            bp.Dispose()
        End If
        Un4seen.BassAsio.BassAsio.BASS_ASIO_Free()
        Un4seen.Bass.Bass.BASS_Free()
        ' The delegates are cleared only after BASS has been freed, so BASS no longer holds them
        ' when they become collectable.
        encodeProc = Nothing
        recproc = Nothing
        encNotify = Nothing
        encNotifyLog = Nothing
        bToneDSP = Nothing
        stallSync = Nothing
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Private Sub OnSyncStalled(ByVal Handle As Integer, ByVal channel As Integer, ByVal data As Integer, ByVal user As IntPtr)
        ' here we're just sending the sync to the UI
        If Not AppHelpers.IsDebugMode() Then On Error Resume Next
        RaiseEvent Message("Sync Stalled")
    End Sub

    ''' <summary>
    ''' Sync set by StartTestTone that fires at the end of the tone. The input slides back to full
    ''' volume over one second. The emergency stream is raised only if it is not already sliding, so
    ''' an emergency fade in progress keeps its target.
    ''' </summary>
    Private Sub RestoreInputVolume(ByVal Handle As Integer, ByVal channel As Integer, ByVal data As Integer, ByVal user As IntPtr)
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        Bass.BASS_ChannelSlideAttribute(RChan, BASSAttribute.BASS_ATTRIB_VOL, 1, 1000)
        If Bass.BASS_ChannelIsSliding(EmergencyMixer, BASSAttribute.BASS_ATTRIB_VOL) = False Then Bass.BASS_ChannelSlideAttribute(EmergencyMixer, BASSAttribute.BASS_ATTRIB_VOL, 1, 1000)
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Record callback created in New. It returns True and does nothing with the data.
    ''' </summary>
    Private Function DoRecord(ByVal Handle As Integer, ByVal buffer As IntPtr, ByVal length As Integer, ByVal user As IntPtr) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Encoder callback passed to BASS_Encode_Start in StartCasting. It does nothing with the
    ''' encoded data it receives.
    ''' </summary>
    Private Function DoEncode(ByVal Handle As Integer, ByVal channel As Integer, ByVal buffer As IntPtr, ByVal length As Integer, ByVal user As IntPtr) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Notify callback attached to CastEncoder. It ignores the status, so a dropped connection is
    ''' only noticed by bkgCheckConnection's polling.
    ''' </summary>
    Private Sub DoSync(ByVal h As Integer, ByVal d As Integer, ByVal u As IntPtr)
        On Error Resume Next
        Exit Sub
    End Sub

    ''' <summary>
    ''' Forwards the notification status code to EncoderLogEvent listeners.
    ''' </summary>
    Private Sub DoSyncLog(ByVal h As Integer, ByVal d As Integer, ByVal u As IntPtr)
        RaiseEvent EncoderLogEvent(d)
    End Sub

    ''' <summary>
    ''' Reports False while StartCasting is still running or when no encoder exists. Otherwise any
    ''' state except stopped counts as active.
    ''' </summary>
    Public Function IsActive() As Boolean
        If CastEncoder > 0 AndAlso CastStarting = 0 Then
            Return BassEnc.BASS_Encode_IsActive(CastEncoder) <> BASSActive.BASS_ACTIVE_STOPPED
        Else
            Return False
        End If
    End Function

    Private Sub Statistics(Stats As _Stats)
        RaiseEvent GotStats(Stats)
    End Sub

    Public Sub ShowDSPConfig()
        Exit Sub
    End Sub
    Public Sub StopDSP()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets CastingStatus and CastStarting first, then stops any previous encoder, ensures a source
    ''' mixer exists, builds the encoder command line, and rebuilds the split and casting mixers. It
    ''' starts the encoder, connects it to the server or opens the local server, reports the
    ''' outcome, and returns whether the connection was set up.
    ''' </summary>
    Public Function StartCasting(Optional ByVal MyMixerChan As Integer = 0) As Boolean
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        CastingStatus = 1
        CastStarting = 1
        Dim MP3File As String = ""
        Dim Encodeas As String = ""
        Dim CastInit As Boolean = False

        ' The notify callback is detached before the old encoder is stopped so DoSync gets no
        ' calls during teardown.
        If CastEncoder <> 0 Then
            BassEnc.BASS_Encode_SetNotify(CastEncoder, Nothing, IntPtr.Zero)
            BassEnc.BASS_Encode_Stop(CastEncoder)
            CastEncoder = 0
        End If

        ' With no mixer given, the input device is reopened through StartMonitoring. The reconnect
        ' worker passes AppHelpers.MixerChannel, so in that case the existing mixer is reused.
        If MyMixerChan = 0 Then
            StartMonitoring(0, 44100, 0)
        Else
            MixerSampleRate = AppHelpers.SampleRate
            DecodeMixer = MyMixerChan
        End If

        ' DeviceType is re-read from settings here, overriding whatever value the field held. It
        ' then chooses the encoder flags below.
        DeviceType = CInt(AppHelpers.ReadSetting("Settings", "DeviceType", 0))

        Select Case CastAs
            Case _CastAs.AAC
                ' ffmpeg reads raw signed 16-bit little-endian PCM from stdin and writes ADTS AAC
                ' to stdout. With Channels 2, Frequency 44100 and Bitrate 128 the arguments
                ' include "-ac 2 -ar 44100" and "-b:a 128k".
                MP3File = "ffmpeg-lite.exe -loglevel -8 -f s16le -ac " & Channels & " -ar " & Frequency & " -i - -f adts -b:a " & Bitrate & "k  -c:a aac -"
                Encodeas = BassEnc.BASS_ENCODE_TYPE_AAC
            Case _CastAs.AAC_HE
                Dim cutoff As String = ""
                ' A bitrate of 128 or above gets a 20000 cutoff, 72 to 127 gets 18000, and below
                ' 72 gets none. A bitrate of 56 or less switches to the v2 profile. For example,
                ' 64 gives plain aac_he with no cutoff, and 48 gives aac_he_v2.
                If Bitrate >= 128 Then cutoff = "-cutoff 20000 "
                If Bitrate >= 72 And Bitrate < 128 Then cutoff = "-cutoff 18000 "

                Dim version As String = ""
                If Bitrate <= 56 Then version = "_v2"

                MP3File = "ffmpeg-lite.exe -loglevel -8 -f s16le -ac " & Channels & " -ar " & Frequency & " -i - -f adts -b:a " & Bitrate & "k  -c:a libfdk_aac " & cutoff & "-profile:a aac_he" & version & " -"
                Encodeas = BassEnc.BASS_ENCODE_TYPE_AAC
            Case _CastAs.OGG
                ' oggenc2 is told the raw rate, channel count and bit depth, and downmixes when
                ' Channels is 1.
                MP3File = "oggenc2.exe -Q " & If(Channels = 1, "--downmix ", "") & "--ignorelength -r --raw-rate=" & Frequency & "  --raw-chan=" & Channels & " --raw-bits=" & Bits & " -b " & Bitrate & " -"
                Encodeas = BassEnc.BASS_ENCODE_TYPE_OGG
            Case _CastAs.OPUS
                ' opusenc reads raw little-endian PCM of the given shape from stdin and writes to
                ' stdout. It downmixes to mono when Channels is 1.
                MP3File = "opusenc.exe  " & If(Channels = 1, "--downmix-mono ", "") &
                    "--bitrate " & Bitrate &
                    " --raw" &
                    " --raw-bits=" & Bits &
                    " --raw-rate=" & Frequency &
                    " --raw-chan=" & Channels &
                    " --ignorelength" &
                    " --raw-endianness 0" &
                    " - -"
                Encodeas = BassEnc.BASS_ENCODE_TYPE_OGG
            Case Else
                ' lame takes the sample rate in kHz. 11025 maps to "11.0" and 22050 to "22.1". Any
                ' other rate is divided by 1000 with a decimal comma replaced by a dot, so 44100
                ' gives "44.1" on any locale and 48000 gives "48".
                Dim Smp As String = ""
                Select Case Frequency
                    Case 11025
                        Smp = "11.0"
                    Case 22050
                        Smp = "22.1"
                    Case Else
                        Smp = (Frequency / 1000).ToString.Replace(",", ".")
                End Select

                Dim ChannelArg As String = " -m s"
                If Channels = 1 Then ChannelArg = " -m m"
                MP3File = "lame.exe -r -s " & Smp & " --bitwidth " & Bits & ChannelArg & " --quiet -h --noreplaygain -b " & Bitrate & " --resample " & Smp & " - -"
                Encodeas = BassEnc.BASS_ENCODE_TYPE_MP3
        End Select

        ' The previous casting mixer and its source split are freed so that each call starts from
        ' fresh handles.
        If CastingMixer <> 0 Then
            BassMix.BASS_Mixer_ChannelRemove(CastingMixer)
            Un4seen.Bass.Bass.BASS_StreamFree(CastingMixer)
            CastingMixer = 0
        End If
        If EncoderSourceMixer <> 0 Then
            Un4seen.Bass.Bass.BASS_StreamFree(EncoderSourceMixer)
            EncoderSourceMixer = 0
        End If

        ' Picks the encoder source: the processed DecodeMixer, or the no-DSP mixer when BypassDSP
        ' is set.
        If Not BypassDSP Then
            EncoderSourceMixer = BassMix.BASS_Split_StreamCreate(DecodeMixer, BASSFlag.BASS_STREAM_DECODE, Nothing)
        Else
            EncoderSourceMixer = BassMix.BASS_Split_StreamCreate(AppHelpers.MixerChannelNoDsp, BASSFlag.BASS_STREAM_DECODE, Nothing)
        End If

        ' CastingMixer is created as a playing channel at the cast format. Its rate attribute gets
        ' 900 added at 44100 Hz and above, so 44100 gives 45000 and 48000 gives 48900, while 22050
        ' stays 22050.
        CastingMixer = BassMix.BASS_Mixer_StreamCreate(Frequency, Channels, BASSFlag.BASS_DEFAULT)
        Un4seen.Bass.Bass.BASS_ChannelSetAttribute(CastingMixer, BASSAttribute.BASS_ATTRIB_FREQ, Frequency + If(Frequency >= 44100, 900, 0))
        ' For mono casts the source is downmixed while being added, so the encoder receives one
        ' channel.
        If Channels = 1 Then
            BassMix.BASS_Mixer_StreamAddChannel(CastingMixer, EncoderSourceMixer, BASSFlag.BASS_MIXER_DOWNMIX Or BASSFlag.BASS_MIXER_LIMIT)
        Else
            BassMix.BASS_Mixer_StreamAddChannel(CastingMixer, EncoderSourceMixer, BASSFlag.BASS_MIXER_LIMIT)
        End If

        ' No WAV header is sent, which matches the raw-input command lines above. The WASAPI and
        ' ASIO cases also convert floating-point data to 16-bit before it reaches the encoder; the
        ' DirectSound case leaves that flag out.
        Select Case DeviceType
            Case _DeviceType.WASAPI
                CastEncoder = BassEnc.BASS_Encode_Start(CastingMixer, MP3File, BASSEncode.BASS_ENCODE_NOHEAD Or BASSEncode.BASS_ENCODE_FP_16BIT Or BASSEncode.BASS_ENCODE_LIMIT, encodeProc, IntPtr.Zero)
            Case _DeviceType.ASIO
                CastEncoder = BassEnc.BASS_Encode_Start(CastingMixer, MP3File, BASSEncode.BASS_ENCODE_NOHEAD Or BASSEncode.BASS_ENCODE_FP_16BIT Or BASSEncode.BASS_ENCODE_LIMIT, encodeProc, IntPtr.Zero)
            Case Else
                CastEncoder = BassEnc.BASS_Encode_Start(CastingMixer, MP3File, BASSEncode.BASS_ENCODE_NOHEAD Or BASSEncode.BASS_ENCODE_LIMIT, encodeProc, IntPtr.Zero)
        End Select

        ' The notify callback is attached only while the delegate still exists, since DisposeProc
        ' sets it to Nothing.
        If Not IsNothing(encNotify) Then BassEnc.BASS_Encode_SetNotify(CastEncoder, encNotify, IntPtr.Zero)

        If StreamURL.Trim.StartsWith("0.0.0.0") Or StreamURL.Trim.StartsWith(":") Then
            CastInit = CBool(BassEnc.BASS_Encode_ServerInit(CastEncoder, "0.0.0.0:" & AppHelpers.GetIPPort(StreamURL.Trim), 64000, 64000, BASSEncodeServer.BASS_ENCODE_SERVER_DEFAULT, Nothing, IntPtr.Zero))
        Else
            CastInit = BassEnc.BASS_Encode_CastInit(CastEncoder, StreamURL.Trim, CStr(IIf(Username.Trim = "", Password.Trim, Username.Trim & ":" & Password.Trim)), Encodeas, Name, WebURL, Genre, Description, Nothing, Bitrate, IsPublic)
        End If

        Dim LastError As String = ""
        ' The BASS error code is read right after initialisation. Only five codes get a text; any
        ' other code leaves LastError empty in the failure message.
        Dim errCode As BASSError = Bass.BASS_ErrorGetCode()
        Select Case errCode
            Case BASSError.BASS_ERROR_UNKNOWN
                LastError = "Unknown error."
            Case BASSError.BASS_ERROR_FILEOPEN
                LastError = "Cannot connect to the server."
            Case BASSError.BASS_ERROR_ALREADY
                LastError = "Stream already in use."
            Case BASSError.BASS_ERROR_ILLPARAM
                LastError = "Server doesn't include a port number."
            Case BASSError.BASS_ERROR_CAST_DENIED
                LastError = "Password invalid. Access denied."
        End Select

        BassEnc.BASS_Encode_SetPaused(CastEncoder, False)
        ' On failure the encoder is stopped and cleared and the meta-file worker is cancelled.
        ' CastingStatus stays 1, so the reconnect worker still runs and retries once it sees the
        ' encoder stopped.
        If CastInit = False Then
            BassEnc.BASS_Encode_SetNotify(CastEncoder, Nothing, IntPtr.Zero)
            BassEnc.BASS_Encode_Stop(CastEncoder)
            CastEncoder = 0
            tdMetaFile = #12:00:00 AM#
            bkgMetaFile.CancelAsync()
            RaiseEvent Message(Description & " Couldn't Connect - " & LastError)
        Else
            ' Playing CastingMixer pulls audio through the chain into the encoder. The meta worker
            ' starts with tdMetaFile cleared, so the current file contents go out on its first
            ' pass.
            Bass.BASS_ChannelPlay(CastingMixer, False)
            If Not bkgMetaFile.IsBusy Then
                tdMetaFile = CDate("00:00:00")
                bkgMetaFile.RunWorkerAsync()
            End If
            ' The silence window restarts at connection time, so a quiet start does not count time
            ' spent before the cast began.
            SilenceDeadline = DateAndTime.Now.AddSeconds(_SilenceLength)
            bCheckedSilence = False

            LastWebserverIP = GetWebserverIP(StreamURL.Trim)

            RaiseEvent Message(Description & " Connected (" & LastWebserverIP & ").")
        End If

        ' The reconnect worker is started after failures as well as successes; if it is already
        ' running, the running instance keeps polling.
        If AutoReconnect Then
            If Not bkgCheckConnection.IsBusy Then bkgCheckConnection.RunWorkerAsync()
        End If
        ' CastStarting is cleared only after all handles are settled, which is what StopCasting
        ' waits for.
        CastStarting = 0

        Return CastInit

Catch_Exception:
        CastStarting = 0
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Function

    ''' <summary>
    ''' Waits until no StartCasting is in progress, then clears CastingStatus so both polling
    ''' workers leave their loops. It stops the encoder before freeing the mixers that feed it, and
    ''' resets the shared levels to zero.
    ''' </summary>
    Public Sub StopCasting()
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        Do
        Loop While CastStarting <> 0

        CastingStatus = 0
        bkgMetaFile.CancelAsync()
        tdMetaFile = #12:00:00 AM#
        If CastEncoder <> 0 Then
            BassEnc.BASS_Encode_SetNotify(CastEncoder, Nothing, IntPtr.Zero)
            BassEnc.BASS_Encode_Stop(CastEncoder)
            CastEncoder = 0
        End If

        If CastingMixer <> 0 Then
            BassMix.BASS_Mixer_ChannelRemove(CastingMixer)
            Un4seen.Bass.Bass.BASS_StreamFree(CastingMixer)
            CastingMixer = 0
        End If

        If EncoderSourceMixer <> 0 Then
            Un4seen.Bass.Bass.BASS_StreamFree(EncoderSourceMixer)
            EncoderSourceMixer = 0
        End If

        ' Listeners see zero levels at once instead of the last values measured.
        RaiseEvent RecordLevel(0, 0)
        AppHelpers.LeftLvl = 0
        AppHelpers.RightLvl = 0
        RaiseEvent Message(Description & " Stopped")

Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Tears down the previous input, mixers and emergency file, calls BASS_Free, and reopens BASS
    ''' and the device chosen by DeviceType to set RChan. When no mixer is passed in, it also builds
    ''' the DSP and no-DSP mixers. The created handles and the device rate are returned through the
    ''' ByRef parameters; when StartCasting passes literals, those write-backs go to temporary
    ''' copies.
    ''' </summary>
    Public Sub StartMonitoring(Optional ByRef iMixerChan As Integer = 0, Optional ByRef DeviceFrequency As Integer = 44100, Optional ByRef iMixerChanNoDSP As Integer = 0)
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception

        ' The DSP and no-DSP mixers are always freed together, because they are always created
        ' together below.
        If DecodeMixer <> 0 Then
            BassMix.BASS_Mixer_ChannelRemove(DecodeMixer)
            Un4seen.Bass.Bass.BASS_StreamFree(DecodeMixer)
            DecodeMixer = 0
            BassMix.BASS_Mixer_ChannelRemove(AppHelpers.MixerChannelNoDsp)
            Un4seen.Bass.Bass.BASS_StreamFree(AppHelpers.MixerChannelNoDsp)
            AppHelpers.MixerChannelNoDsp = 0
        End If

        If RChan <> 0 Then
            BassMix.BASS_Mixer_ChannelRemove(RChan)
            Un4seen.Bass.Bass.BASS_ChannelStop(RChan)
        End If

        ' The emergency file's splits feed the mixers being rebuilt, so it is stopped first.
        StopEmergencyFile()
        Bass.BASS_RecordFree()

        If wb IsNot Nothing Then
            wb.Stop()
            wb.Dispose()
        End If

        If bp IsNot Nothing Then
            bp.Stop()
            bp.Dispose()
        End If

        ' AppHelpers.SSINI is set to 2 and then passed as the channel count to the recorder and to
        ' both handlers.
        AppHelpers.SSINI = 2
        Bass.BASS_Free()

        Select Case DeviceType
            Case _DeviceType.DirectSound
                ' BASS is initialised on device 0, the no-sound device, so channels can exist
                ' without an output device. Recording then starts on DeviceIndex with its first
                ' input switched on.
                Bass.BASS_Init(0, Frequency, BASSInit.BASS_DEVICE_DSOUND, IntPtr.Zero)
                Bass.BASS_RecordInit(DeviceIndex)
                Bass.BASS_RecordSetDevice(DeviceIndex)
                Bass.BASS_RecordSetInput(0, BASSInput.BASS_INPUT_ON, -1)
                ' With no record callback, BASS buffers the captured audio, and the mixers read it
                ' from RChan.
                RChan = Bass.BASS_RecordStart(Frequency, AppHelpers.SSINI, BASSFlag.BASS_DEFAULT, Nothing, IntPtr.Zero)
                DeviceFrequency = Frequency
            Case _DeviceType.WASAPI
                Bass.BASS_Init(0, Frequency, BASSInit.BASS_DEVICE_DEFAULT, IntPtr.Zero)
                ' The handler is asked for Frequency, but DeviceFrequency reports the rate the
                ' device actually opened with. The full-duplex call exposes the capture as a
                ' decode stream through OutputChannel.
                wb = New BassWasapiHandler(DeviceIndex, False, Frequency, AppHelpers.SSINI, 5, 0)
                wb.Init()
                DeviceFrequency = CInt(wb.SampleRate)
                wb.SetFullDuplex(0, BASSFlag.BASS_STREAM_DECODE, True)

                If wb.DeviceMute Then wb.DeviceMute = False
                wb.Start()
                RChan = wb.OutputChannel
            Case _DeviceType.ASIO
                Un4seen.Bass.Bass.BASS_Init(0, Frequency, BASSInit.BASS_DEVICE_DEFAULT, IntPtr.Zero)
                ' If ASIO initialisation fails on this device, the device is selected instead
                ' before the handler is built.
                If Not BassAsio.BASS_ASIO_Init(DeviceIndex, BASSASIOInit.BASS_ASIO_THREAD) Then
                    BassAsio.BASS_ASIO_SetDevice(DeviceIndex)
                End If
                ' The handler opens one channel when ASIOChannel1 equals ASIOChannel2, and
                ' otherwise AppHelpers.SSINI channels.
                bp = New BassAsioHandler(bAsioMode, DeviceIndex, ASIOChannel1, If(ASIOChannel1 = ASIOChannel2, 1, AppHelpers.SSINI), BASSASIOFormat.BASS_ASIO_FORMAT_FLOAT, -1)

                DeviceFrequency = CInt(bp.SampleRate)
                Un4seen.BassAsio.BassAsio.BASS_ASIO_ChannelEnable(bAsioMode, ASIOChannel1, Nothing, IntPtr.Zero)
                ' Joining the second input channel to the first makes them deliver frames together
                ' as one stereo source.
                Un4seen.BassAsio.BassAsio.BASS_ASIO_ChannelJoin(bAsioMode, ASIOChannel2, ASIOChannel1)
                bp.SetFullDuplex(0, BASSFlag.BASS_STREAM_DECODE, True)
                bp.Start(0, 0)
                RChan = bp.OutputChannel
        End Select

        ' Builds RChan, then the PrimaryMetering decode mixer, then two splits, each feeding its
        ' own 44100 Hz stereo decode mixer. One becomes DecodeMixer and the other
        ' AppHelpers.MixerChannelNoDsp. Each mixer's rate attribute is set to 45000.
        If iMixerChan = 0 Then
            Dim PrimaryMetering As Integer = BassMix.BASS_Mixer_StreamCreate(44100, 2, BASSFlag.BASS_STREAM_DECODE)
            Bass.BASS_ChannelSetAttribute(PrimaryMetering, BASSAttribute.BASS_ATTRIB_FREQ, 45000)
            BassMix.BASS_Mixer_StreamAddChannel(PrimaryMetering, RChan, BASSFlag.BASS_MIXER_LIMIT)

            Dim PrimaryMeteringDSP As Integer = BassMix.BASS_Split_StreamCreate(PrimaryMetering, BASSFlag.BASS_STREAM_DECODE, Nothing)
            iMixerChan = BassMix.BASS_Mixer_StreamCreate(44100, 2, BASSFlag.BASS_STREAM_DECODE)
            Bass.BASS_ChannelSetAttribute(iMixerChan, BASSAttribute.BASS_ATTRIB_FREQ, 45000)
            BassMix.BASS_Mixer_StreamAddChannel(iMixerChan, PrimaryMeteringDSP, BASSFlag.BASS_MIXER_LIMIT)

            Dim PrimaryMeteringNoDSP As Integer = BassMix.BASS_Split_StreamCreate(PrimaryMetering, BASSFlag.BASS_STREAM_DECODE, Nothing)
            iMixerChanNoDSP = BassMix.BASS_Mixer_StreamCreate(44100, 2, BASSFlag.BASS_STREAM_DECODE)
            Bass.BASS_ChannelSetAttribute(iMixerChanNoDSP, BASSAttribute.BASS_ATTRIB_FREQ, 45000)
            BassMix.BASS_Mixer_StreamAddChannel(iMixerChanNoDSP, PrimaryMeteringNoDSP, BASSFlag.BASS_MIXER_LIMIT)

            DecodeMixer = iMixerChan
            AppHelpers.MixerChannelNoDsp = iMixerChanNoDSP

            Bass.BASS_ChannelPlay(DecodeMixer, False)
            Bass.BASS_ChannelPlay(AppHelpers.MixerChannelNoDsp, False)
        End If

Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Public Sub StartTestTone()
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception

        ' A mixer published in AppHelpers.MixerChannel takes priority over the one built by
        ' StartMonitoring.
        If AppHelpers.MixerChannel <> 0 Then DecodeMixer = AppHelpers.MixerChannel
        If TestToneChan <> 0 Then
            BassMix.BASS_Mixer_ChannelRemove(TestToneChan)
            Un4seen.Bass.Bass.BASS_StreamFree(TestToneChan)
            toneHandle.Free()
            TestToneChan = 0
        End If
        If TestToneChan = 0 Then
            Dim s As UnmanagedMemoryStream = AudioResources.ImageResources.ResourceManager.GetStream("tone")
            Dim len As Long = s.Length
            Dim data As Byte() = New Byte(len - 1) {}
            s.Read(data, 0, CInt(len))
            s.Close()
            ' The resource bytes are pinned so their address stays valid for the whole life of the
            ' memory stream. The handle is freed only after the stream is freed, here on the next
            ' call or in DisposeProc.
            toneHandle = GCHandle.Alloc(data, GCHandleType.Pinned)

            TestToneChan = Bass.BASS_StreamCreateFile(toneHandle.AddrOfPinnedObject(), 0, len, BASSFlag.BASS_SAMPLE_FLOAT Or BASSFlag.BASS_STREAM_DECODE)

            ' Two splits let the tone reach both the DSP and the no-DSP mixers from a single
            ' decoded stream.
            TestToneChans(0) = BassMix.BASS_Split_StreamCreate(TestToneChan, BASSFlag.BASS_STREAM_DECODE, Nothing)
            TestToneChans(1) = BassMix.BASS_Split_StreamCreate(TestToneChan, BASSFlag.BASS_STREAM_DECODE, Nothing)
            BassMix.BASS_Mixer_StreamAddChannel(DecodeMixer, TestToneChans(0), BASSFlag.BASS_DEFAULT)
            BassMix.BASS_Mixer_StreamAddChannel(AppHelpers.MixerChannelNoDsp, TestToneChans(1), BASSFlag.BASS_DEFAULT)
        End If

        If TestToneChan <> 0 Then
            BassMix.BASS_Mixer_ChannelPlay(TestToneChan)
            ' When the tone ends, RestoreInputVolume brings the input and emergency levels back from the
            ' 0.2 duck set below.
            Bass.BASS_ChannelSetSync(TestToneChan, BASSSync.BASS_SYNC_END Or BASSSync.BASS_SYNC_MIXTIME, 0, gainSync, IntPtr.Zero)
            Bass.BASS_ChannelSlideAttribute(RChan, BASSAttribute.BASS_ATTRIB_VOL, 0.2, 500)
            Bass.BASS_ChannelSlideAttribute(EmergencyMixer, BASSAttribute.BASS_ATTRIB_VOL, 0.2, 500)
        End If

Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Public Sub StartLogging(ByVal Filename As String)

    End Sub
    Public Sub StopLogging()

    End Sub

    ''' <summary>
    ''' Builds the file name from _LogPath and the local time formatted as yyyyMMdd-HHmmss, with no
    ''' extension, and passes it to StartLogging.
    ''' </summary>
    Public Sub TriggerLogging(Optional ByVal Reconnect As Boolean = False)
        Dim Filename As String = _LogPath & Now.ToString("yyyyMMdd-HHmmss")
        StartLogging(Filename)
    End Sub

    ''' <summary>
    ''' Encodes an existing file with LAME to an MP3 in the same folder under the same base name at
    ''' 44100 Hz, for example "C:\rec\a.wav" becomes "C:\rec\a.mp3". It does nothing when the file
    ''' does not exist.
    ''' </summary>
    Public Sub ConvertWAV(ByVal Filename As String, ByVal ConvertTo As _CastAs)
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        Dim lameEncoder As EncoderLAME
        If File.Exists(Filename) = True Then
            lameEncoder = New EncoderLAME(0)
            lameEncoder.InputFile = Filename
            lameEncoder.OutputFile = Path.GetDirectoryName(Filename) & "\" & Path.GetFileNameWithoutExtension(Filename) & ".mp3"

            lameEncoder.LAME_TargetSampleRate = 44100
            BaseEncoder.EncodeFile(lameEncoder, Nothing, True, False, True, -1.0, -1.0)
        End If
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Fills Devices for the given API; bAsioMode stores InputDevice for the later ASIO calls.
    ''' DirectSound inputs keep their BASS index. DirectSound outputs skip BASS device 0 and shift
    ''' each index down, so BASS device 1 is stored under key 0. WASAPI lists enabled non-loopback
    ''' inputs for input, or enabled loopback devices otherwise. ASIO devices are read until
    ''' GetDeviceInfo returns Nothing.
    ''' </summary>
    Public Sub Init(ByVal DeviceEncodeType As _DeviceType, Optional InputDevice As Boolean = False)
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception

        bAsioMode = InputDevice
        Devices.Clear()
        DeviceType = DeviceEncodeType
        Select Case DeviceType
            Case _DeviceType.DirectSound
                If InputDevice Then
                    Dim c As Integer = Bass.BASS_RecordGetDeviceCount - 1
                    For i As Integer = 0 To c
                        Devices.Add(i, Bass.BASS_RecordGetDeviceInfo(i).name)
                    Next
                Else
                    Dim c As Integer = Bass.BASS_GetDeviceCount() - 1
                    For i As Integer = 1 To c ' Skip the Windows Default
                        Devices.Add(i - 1, Bass.BASS_GetDeviceInfo(i).name)
                    Next
                End If
            Case _DeviceType.WASAPI
                Dim c As Integer = BassWasapi.BASS_WASAPI_GetDeviceCount - 1
                For i As Integer = 0 To c
                    Dim deviceinfo As BASS_WASAPI_DEVICEINFO = BassWasapi.BASS_WASAPI_GetDeviceInfo(i)
                    If InputDevice Then
                        If deviceinfo.IsEnabled AndAlso deviceinfo.IsInput AndAlso deviceinfo.IsLoopback = False Then
                            Devices.Add(i, deviceinfo.name)
                        End If
                    Else
                        If deviceinfo.IsEnabled AndAlso deviceinfo.IsLoopback Then
                            Devices.Add(i, deviceinfo.name)
                        End If
                    End If
                Next
            Case _DeviceType.ASIO
                Dim i As Integer = 0
                Dim info As New BASS_ASIO_DEVICEINFO
                ' The ASIO loop starts with a non-Nothing placeholder so that it runs at least
                ' once and ends at the first index with no device.
                Do Until info Is Nothing
                    info = BassAsio.BASS_ASIO_GetDeviceInfo(i)
                    If info IsNot Nothing Then
                        Devices.Add(i, info.name)
                    End If
                    i += 1
                Loop
        End Select
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' A one-argument call binds to this overload, since Visual Basic prefers the candidate that
    ''' needs no optional defaults. DirectSound skips BASS device 0 but keeps the BASS index as the
    ''' key, so BASS device 1 is key 1 here and key 0 in the other overload. WASAPI lists every
    ''' enabled non-loopback device, input or output.
    ''' </summary>
    Public Sub Init(ByVal DeviceEncodeType As _DeviceType)
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception

        Devices.Clear()
        DeviceType = DeviceEncodeType
        Select Case DeviceEncodeType
            Case _DeviceType.DirectSound
                Dim i As Integer = 0
                For Each device As Un4seen.Bass.BASS_DEVICEINFO In Un4seen.Bass.Bass.BASS_GetDeviceInfos()
                    If i > 0 Then
                        Devices.Add(i, device.name)
                    End If
                    i += 1
                Next

            Case _DeviceType.WASAPI
                Dim c As Integer = BassWasapi.BASS_WASAPI_GetDeviceCount - 1
                For i As Integer = 0 To c
                    Dim deviceinfo As BASS_WASAPI_DEVICEINFO = BassWasapi.BASS_WASAPI_GetDeviceInfo(i)
                    If deviceinfo.IsEnabled AndAlso deviceinfo.IsLoopback = False Then
                        Devices.Add(i, deviceinfo.name)
                    End If
                Next
            Case _DeviceType.ASIO
                Dim i As Integer = 0
                Dim info As New BASS_ASIO_DEVICEINFO
                Do Until info Is Nothing
                    info = BassAsio.BASS_ASIO_GetDeviceInfo(i)
                    If info IsNot Nothing Then
                        Devices.Add(i, info.name)
                    End If
                    i += 1
                Loop
        End Select
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Opens or selects the ASIO device, then lists input channels from 0 upward until
    ''' ChannelGetInfo fails, labelling each as "[n] : " followed by the channel info text.
    ''' </summary>
    Public Sub GetASIOChannels()
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception

        If Not BassAsio.BASS_ASIO_Init(DeviceIndex, BASSASIOInit.BASS_ASIO_THREAD) Then
            BassAsio.BASS_ASIO_SetDevice(DeviceIndex)
        End If
        Dim inf As New BASS_ASIO_CHANNELINFO
        Dim chan As Integer = 0
        ASIOChannels.Clear()
        Do While BassAsio.BASS_ASIO_ChannelGetInfo(True, chan, inf)
            ASIOChannels.Add(chan, "[" & chan & "] : " & inf.ToString)
            chan += 1
        Loop
        inf = Nothing

Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Until cancelled, this loop reads both meters every 80 ms, stores the primary peak in
    ''' mCastingLevel, and reports the secondary levels with progress code 10. Errors are skipped,
    ''' so one failed read does not end the loop.
    ''' </summary>
    Private Sub bkgLevelUpdate_DoWork(sender As Object, e As DoWorkEventArgs) Handles bkgLevelUpdate.DoWork
        On Error Resume Next
        Do While Not bkgLevelUpdate Is Nothing
            If bkgLevelUpdate.CancellationPending = True Then
                Exit Do
            Else
                Dim levels As New LevelSample
                levels.LeftLevel = SecondaryVUMeter.LevelL
                levels.RightLevel = SecondaryVUMeter.LevelR
                mCastingLevel = Math.Max(PrimaryVUMeter.LevelL, PrimaryVUMeter.LevelR)
                bkgLevelUpdate.ReportProgress(10, levels)
            End If
            Threading.Thread.Sleep(80)
        Loop
    End Sub

    ''' <summary>
    ''' Runs on the thread that created the worker and raises RecordLevel only for reports tagged
    ''' 10.
    ''' </summary>
    Private Sub bkgLevelUpdate_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bkgLevelUpdate.ProgressChanged
        On Error Resume Next
        If e.ProgressPercentage = 10 Then
            Dim levels As LevelSample = e.UserState
            RaiseEvent RecordLevel(levels.LeftLevel, levels.RightLevel)
        End If
    End Sub

    ''' <summary>
    ''' With threshold 250 and length 5, a reading of 300 pushes the deadline five seconds ahead; if
    ''' silence had been flagged, SilenceDetect then reports audio. If five seconds pass with no
    ''' reading above 250, SilenceDetect reports silence once and sets the flag. While detection is
    ''' off or encoders are stopped, the deadline keeps moving ahead so that switching detection on
    ''' does not fire at once.
    ''' </summary>
    Private Sub tmrLevel_Tick(sender As Object, e As EventArgs) Handles tmrLevel.Tick
        On Error Resume Next
        ' Measure audio level peaks.
        If MonitorLevels = True Then
            If SilenceDetection AndAlso EncodersRunning Then
                If mCastingLevel > SilenceThreshold Then
                    SilenceDeadline = DateAndTime.Now.AddSeconds(_SilenceLength)
                    If bCheckedSilence Then SilenceDetect()
                    bCheckedSilence = False
                End If

                If DateTime.Compare(DateAndTime.Now(), SilenceDeadline) > 0 And bCheckedSilence = False Then
                    SilenceDetect()
                    bCheckedSilence = True
                End If
            Else
                SilenceDeadline = DateAndTime.Now.AddSeconds(_SilenceLength)
                bCheckedSilence = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles between the two states using bCheckedSilence, so repeated calls in the same state do
    ''' nothing. Silence can start the emergency file, and returning audio fades it, both only when
    ''' OnSilenceEmergencyFile is set.
    ''' </summary>
    Private Sub SilenceDetect()
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        If mCastingLevel <= SilenceThreshold Then
            If bCheckedSilence = False Then
                bCheckedSilence = True
                RaiseEvent Message("Silence Detected")
                AppHelpers.bSilence = True

                If OnSilenceEmergencyFile Then PlayEmergencyFile()

                RaiseEvent SilenceEvent(_Silence.SilenceDetected)
            End If
        Else
            If bCheckedSilence = True Then
                bCheckedSilence = False
                RaiseEvent Message("Audio Detected")
                AppHelpers.bSilence = False

                If OnSilenceEmergencyFile Then FadeEmergencyFile()

                RaiseEvent SilenceEvent(_Silence.SoundDetected)
            End If
        End If
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Replaces any previous aux stream with the file, looping it if asked, and adds two splits to
    ''' the DSP and no-DSP mixers. Live input and the emergency stream are ducked to zero over 100
    ''' ms. A missing file or a stream that fails to open raises no events.
    ''' </summary>
    Public Sub PlayAnyFile(ByVal sFile As String, Optional LoopAudio As Boolean = False)
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        If File.Exists(sFile) Then
            If AnyFileMixer <> 0 Then
                BassMix.BASS_Mixer_ChannelRemove(AnyFileMixer)
                Un4seen.Bass.Bass.BASS_StreamFree(AnyFileMixer)
                AnyFileMixer = 0
            End If
            If LoopAudio = True Then
                AnyFileMixer = Bass.BASS_StreamCreateFile(sFile, 0, 0, BASSFlag.BASS_SAMPLE_LOOP Or BASSFlag.BASS_SAMPLE_FLOAT Or BASSFlag.BASS_STREAM_DECODE)
            Else
                AnyFileMixer = Bass.BASS_StreamCreateFile(sFile, 0, 0, BASSFlag.BASS_SAMPLE_FLOAT Or BASSFlag.BASS_STREAM_DECODE)
            End If

            If AnyFileMixer <> 0 Then
                ' set up the decode sources
                AnyFileChans(0) = BassMix.BASS_Split_StreamCreate(AnyFileMixer, BASSFlag.BASS_STREAM_DECODE, Nothing)
                AnyFileChans(1) = BassMix.BASS_Split_StreamCreate(AnyFileMixer, BASSFlag.BASS_STREAM_DECODE, Nothing)
                BassMix.BASS_Mixer_StreamAddChannel(DecodeMixer, AnyFileChans(0), BASSFlag.BASS_DEFAULT)
                BassMix.BASS_Mixer_StreamAddChannel(AppHelpers.MixerChannelNoDsp, AnyFileChans(1), BASSFlag.BASS_DEFAULT)
                Bass.BASS_ChannelSlideAttribute(RChan, BASSAttribute.BASS_ATTRIB_VOL, 0, 100)
                Bass.BASS_ChannelSlideAttribute(EmergencyMixer, BASSAttribute.BASS_ATTRIB_VOL, 0, 100)
                RaiseEvent Message("Playing Aux File = " & sFile)
                RaiseEvent AnyFileStarted()
                bStoppingAnyFile = False
            End If
        End If
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Public Sub FadeAnyFile()
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        ' The bStoppingAnyFile guard means repeated calls during a fade do nothing.
        If AnyFileMixer <> 0 And bStoppingAnyFile = False Then
            bStoppingAnyFile = True
            RaiseEvent Message("Fading Aux File.")
            ' A one-time sync on the end of the two-second volume slide calls StopAnyFile to free
            ' the stream after it reaches silence.
            AnyFileSync = Bass.BASS_ChannelSetSync(AnyFileMixer, BASSSync.BASS_SYNC_SLIDE Or BASSSync.BASS_SYNC_ONETIME, 0, AnyFileSyncProc, IntPtr.Zero)
            Bass.BASS_ChannelSlideAttribute(AnyFileMixer, BASSAttribute.BASS_ATTRIB_VOL, 0, 2000)
            ' The input and the emergency stream are brought back over 500 ms in parallel with the
            ' fade, unless each is already sliding.
            If Not Bass.BASS_ChannelIsSliding(RChan, BASSAttribute.BASS_ATTRIB_VOL) Then Bass.BASS_ChannelSlideAttribute(RChan, BASSAttribute.BASS_ATTRIB_VOL, 1, 500)
            If Bass.BASS_ChannelIsSliding(EmergencyMixer, BASSAttribute.BASS_ATTRIB_VOL) = False Then Bass.BASS_ChannelSlideAttribute(EmergencyMixer, BASSAttribute.BASS_ATTRIB_VOL, 1, 500)
        End If

Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Public Sub StopAnyFile()
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception

        If AnyFileMixer <> 0 Then
            ' The pending slide sync is removed before the stream is freed, so it cannot fire for
            ' a handle that no longer exists.
            Bass.BASS_ChannelRemoveSync(AnyFileMixer, AnyFileSync)
            BassMix.BASS_Mixer_ChannelRemove(AnyFileMixer)
            Bass.BASS_StreamFree(AnyFileMixer)
            AnyFileMixer = 0
            ' Volumes are restored here only for an abrupt stop; a fade has already restored them.
            If bStoppingAnyFile = False Then
                If Bass.BASS_ChannelIsSliding(RChan, BASSAttribute.BASS_ATTRIB_VOL) = False Then Bass.BASS_ChannelSlideAttribute(RChan, BASSAttribute.BASS_ATTRIB_VOL, 1, 500)
                If Bass.BASS_ChannelIsSliding(EmergencyMixer, BASSAttribute.BASS_ATTRIB_VOL) = False Then Bass.BASS_ChannelSlideAttribute(EmergencyMixer, BASSAttribute.BASS_ATTRIB_VOL, 1, 500)
            End If

            bStoppingAnyFile = False
        End If
        ' The message and the event are raised even when no aux file was playing.
        RaiseEvent Message("Stopping Aux File.")
        RaiseEvent AnyFileStopped()
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

#Region "Emergency File"
    ''' <summary>
    ''' Replaces any previous emergency stream with the file, looped, and adds its two splits to the
    ''' DSP and no-DSP mixers. Unlike PlayAnyFile it does not duck the live input. A missing file
    ''' does nothing.
    ''' </summary>
    Public Sub PlayEmergencyFile()
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        If File.Exists(EmergencyFile) Then
            If EmergencyMixer <> 0 Then
                BassMix.BASS_Mixer_ChannelRemove(EmergencyMixer)
                Un4seen.Bass.Bass.BASS_StreamFree(EmergencyMixer)
                EmergencyMixer = 0
            End If
            EmergencyMixer = Bass.BASS_StreamCreateFile(EmergencyFile, 0, 0, BASSFlag.BASS_SAMPLE_LOOP Or BASSFlag.BASS_SAMPLE_FLOAT Or BASSFlag.BASS_STREAM_DECODE)

            If EmergencyMixer <> 0 Then
                ' set up the decode sources
                EmergencyChans(0) = BassMix.BASS_Split_StreamCreate(EmergencyMixer, BASSFlag.BASS_STREAM_DECODE, Nothing)
                EmergencyChans(1) = BassMix.BASS_Split_StreamCreate(EmergencyMixer, BASSFlag.BASS_STREAM_DECODE, Nothing)
                BassMix.BASS_Mixer_StreamAddChannel(DecodeMixer, EmergencyChans(0), BASSFlag.BASS_DEFAULT)
                BassMix.BASS_Mixer_StreamAddChannel(AppHelpers.MixerChannelNoDsp, EmergencyChans(1), BASSFlag.BASS_DEFAULT)
                RaiseEvent Message("Playing Emergency File")
                RaiseEvent EmergencyFileStarted()
                bStoppingEmerg = False
            End If
        End If
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Fades the emergency stream to zero over two seconds, and a one-time slide sync then frees it
    ''' through StopEmergencyFile. When nothing is playing it calls StopEmergencyFile directly, so
    ''' EmergencyFileStopped is still raised.
    ''' </summary>
    Public Sub FadeEmergencyFile()
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        If EmergencyMixer <> 0 Then
            bStoppingEmerg = True
            RaiseEvent Message("Stopping Emergency File.")
            EmergencyStopSync = Bass.BASS_ChannelSetSync(EmergencyMixer, BASSSync.BASS_SYNC_SLIDE Or BASSSync.BASS_SYNC_ONETIME, 0, EmergencyFileSyncProc, IntPtr.Zero)

            Bass.BASS_ChannelSlideAttribute(EmergencyMixer, BASSAttribute.BASS_ATTRIB_VOL, 0, 2000)
        Else
            StopEmergencyFile()
        End If

Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ' Stop Emergency File (Flush)
    Public Sub StopEmergencyFile()
        ' Removes the fade sync, frees the stream, and restarts the silence window so detection
        ' times a new quiet spell from now. StartMonitoring also calls it before rebuilding the
        ' mixers.
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception

        If EmergencyMixer <> 0 Then
            Bass.BASS_ChannelRemoveSync(EmergencyMixer, EmergencyStopSync)

            BassMix.BASS_Mixer_ChannelRemove(EmergencyMixer)
            Bass.BASS_StreamFree(EmergencyMixer)
            EmergencyMixer = 0
            bStoppingEmerg = False
            SilenceDeadline = DateAndTime.Now.AddSeconds(_SilenceLength)
            bCheckedSilence = False
        End If

        RaiseEvent EmergencyFileStopped()

Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub
#End Region

    ''' <summary>
    ''' Returns the current listener count, also passed back through C, with the peak through P;
    ''' both are 0 when CastEncoder is 0. StatsType 0 asks the encoder's server and falls back to
    ''' Icecast's JSON status; StatsType 1 queries StatsStreamURL as Shoutcast or Icecast. On an
    ''' exception the current count is set to 0, and the peak keeps any value already parsed.
    ''' </summary>
    Public Function GetStatsFromShoutcastIcecast(ByRef P As Integer, ByRef C As Integer) As Integer
        Dim CurrentListeners As Integer = 0
        Dim PeakListeners As Integer = 0
        Dim WebData As String = ""

        If CastEncoder <> 0 Then
            Dim nPos As Integer
            Dim nPos2 As Integer
            Dim sName As String
            Const sCL As String = "<CURRENTLISTENERS>"
            Const sPL As String = "<PEAKLISTENERS>"
            Const sEndCL As String = "</CURRENTLISTENERS>"
            Const sEndPL As String = "</PEAKLISTENERS>"
            Try
                If StatsType = 0 Then ' Display Stats

                    WebData = BassEnc.BASS_Encode_CastGetStats(CastEncoder, BASSEncodeStats.BASS_ENCODE_STATS_SHOUT, Password)
                    If WebData IsNot Nothing Then
                        ' start of listener count
                        sName = sCL
                        ' Reads the number between the opening and closing tags; for
                        ' "<X><CURRENTLISTENERS>12</CURRENTLISTENERS>" the slice is "12". A tag
                        ' found at position 0 or not found leaves the count at 0.
                        nPos = WebData.IndexOf(sName)
                        nPos2 = WebData.IndexOf(sEndCL)

                        If nPos > 0 AndAlso nPos2 > 0 Then
                            nPos = nPos + Len(sName)
                            ' current listener count
                            CurrentListeners = Integer.Parse(WebData.Substring(nPos, nPos2 - nPos))
                        End If

                        ' peak listener count
                        sName = sPL
                        nPos = WebData.IndexOf(sName)
                        nPos2 = WebData.IndexOf(sEndPL)

                        If nPos > 0 AndAlso nPos2 > 0 Then
                            nPos = nPos + Len(sName)
                            PeakListeners = Integer.Parse(WebData.Substring(nPos, nPos2 - nPos))
                        End If
                    Else
                        ' When BASSenc returns no Shoutcast stats, the Icecast status JSON is
                        ' fetched from the stream's host and port and converted to XML for XPath
                        ' queries.
                        Using client As WebClient = New WebClient()
                            Dim streamUri As New Uri("http://" & StreamURL)
                            WebData = client.DownloadString("http://" & streamUri.Authority & "/status-json.xsl")
                            If Not IsNothing(WebData) Then
                                Dim body As XmlDocument = JsonConvert.DeserializeXmlNode(WebData)
                                Dim host As String = body.SelectSingleNode("icestats/host").InnerText

                                For Each it As XmlNode In body.SelectNodes("icestats/source")
                                    ' Only the source whose listen URL path matches the stream's
                                    ' path is used; for StreamURL "host:8000/live", that is the
                                    ' source at "/live".
                                    If streamUri.AbsolutePath = New Uri(it("listenurl").InnerText).AbsolutePath Then
                                        CurrentListeners = Val(it("listeners").InnerText)
                                        PeakListeners = Val(it("listener_peak").InnerText)
                                    End If
                                Next
                            End If
                        End Using
                    End If

                ElseIf StatsType = 1 Then ' Read Stats Connection

                    If StatsServerType = 0 Then
                        Dim statsUri As New Uri("http://" & AppHelpers.EncodeURL(StatsStreamURL))
                        ' Builds the Shoutcast admin XML request from the stats host, the port
                        ' from GetIPPort, the stream id from GetDIR and the stats password.
                        Dim url As String = "http://" & statsUri.Host & ":" & Val(AppHelpers.GetIPPort(StatsStreamURL)) & "/admin.cgi?mode=viewxml&page=1&sid=" & AppHelpers.GetDIR(StatsStreamURL, StatsServerType) & "&pass=" & StatsPassword
                        WebData = DownloadString(url)
                        If WebData <> "" Then
                            Dim doc As New XmlDocument
                            doc.XmlResolver = Nothing
                            doc.Load(New StringReader(WebData))
                            CurrentListeners = Convert.ToInt32(doc.GetElementsByTagName("CURRENTLISTENERS").Item(0).InnerText)
                            Dim doc2 As New XmlDocument
                            doc2.XmlResolver = Nothing
                            doc2.Load(New StringReader(WebData))
                            ' The peak comes from the MAXLISTENERS element of the same response.
                            PeakListeners = Convert.ToInt32(doc2.GetElementsByTagName("MAXLISTENERS").Item(0).InnerText)
                        End If
                    ElseIf StatsServerType = 1 Then
                        Using client As WebClient = New WebClient()
                            Dim statsUri As New Uri("http://" & AppHelpers.EncodeURL(StatsStreamURL))
                            Dim StreamPath As String = AppHelpers.GetDIR(StatsStreamURL, StatsServerType)
                            ' The mount is added to the query only when GetDIR returns a path.
                            Dim url As String = "http://" & statsUri.Host & ":" & Val(AppHelpers.GetIPPort(StatsStreamURL)) & "/status-json.xsl" & If(StreamPath <> "", "?mount=/" & StreamPath, "")
                            WebData = client.DownloadString(url)
                            If WebData <> "" Then
                                Dim body As XmlDocument = JsonConvert.DeserializeXmlNode(WebData)
                                Dim host As String = body.SelectSingleNode("icestats/host").InnerText

                                ' Every returned source overwrites the counts, so with several
                                ' sources the last one decides.
                                For Each it As XmlNode In body.SelectNodes("icestats/source")
                                    CurrentListeners = Val(it("listeners").InnerText)
                                    PeakListeners = Val(it("listener_peak").InnerText)
                                Next
                            End If
                        End Using
                    End If
                End If
            Catch ex As Exception
                AppHelpers.WriteLog("Stats Error: " & ex.Message, True, False)
                CurrentListeners = 0
            End Try
        End If
        C = CurrentListeners
        P = PeakListeners
        Return CurrentListeners
    End Function

    ''' <summary>
    ''' Downloads with a browser-style user agent and strips newline characters from the result. On
    ''' failure it returns the exception message in place of data, which the caller then fails to
    ''' parse as XML and handles in its own Catch.
    ''' </summary>
    Private Function DownloadString(ByVal Address As String) As String
        Dim client As WebClient = New WebClient()
        Dim DownloadData As String = ""

        Try
            client.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")
            DownloadData = client.DownloadString(Address)
        Catch ex As Exception
            Return ex.Message
        Finally
            client.Dispose()
        End Try
        DownloadData = Regex.Replace(DownloadData, "\n", "")
        Return DownloadData
    End Function

    ''' <summary>
    ''' Always records the title in AppHelpers.CurrentTitle. With Delaymeta set, it queues the title
    ''' for DelayMetaMS milliseconds later and returns True at once. Otherwise it sends the UTF-8
    ''' bytes to the server and reports through bkgMetaFile, which raises Message on the worker's
    ''' creating thread. The direct Message is raised only when IgnoreRaiseEvent is False.
    ''' </summary>
    Public Function SetTitle(ByVal Title As String, Optional ByVal URL As String = Nothing, Optional ByVal IgnoreRaiseEvent As Boolean = True) As Boolean
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception

        AppHelpers.CurrentTitle = Title
        Dim ret As Boolean = False
        Dim Encoder As System.Text.Encoding = System.Text.Encoding.UTF8

        If Delaymeta Then
            Dim tmrMetaDelay As DateTime = DateTime.Now.AddMilliseconds(DelayMetaMS)
            tmrDelayList.Add(tmrMetaDelay, Title)
            ret = True
        Else
            If IgnoreRaiseEvent = False Then RaiseEvent Message(Description & " Meta Sent '" & Title & "'")
            ret = BassEnc.BASS_Encode_CastSetTitle(CastEncoder, Encoder.GetBytes(Title), Nothing)
            bkgMetaFile.ReportProgress(10, Description & " Meta Sent '" & Title & "'")
        End If
        Return ret

Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Function

    Public Function URIEncodeDataString(ByVal [String] As String) As String
        Return Uri.EscapeDataString([String])
    End Function

    ''' <summary>
    ''' Iterates over a snapshot made with ToList so that due entries can be removed from the
    ''' dictionary inside the loop. With DelayMetaMS 3000, a title queued at time t is sent on the
    ''' first tick at or after t plus 3 seconds.
    ''' </summary>
    Private Sub tmrMetaDelay_Tick(sender As Object, e As EventArgs) Handles tmrMetaDelay.Tick
        On Error Resume Next

        ' Fixed at True, so delayed titles are reported only through the meta worker's progress
        ' path.
        Dim IgnoreRaiseEvent As Boolean = True

        For Each itm In tmrDelayList.ToList
            If DateTime.Now >= itm.Key Then
                tmrDelayList.Remove(itm.Key)
                Dim Encoder As System.Text.Encoding = System.Text.Encoding.UTF8

                BassEnc.BASS_Encode_CastSetTitle(CastEncoder, Encoder.GetBytes(itm.Value), Nothing)
                If IgnoreRaiseEvent = False Then RaiseEvent Message(Description & " Meta Sent '" & itm.Value & "'")
                bkgMetaFile.ReportProgress(10, Description & " Meta Sent '" & itm.Value & "'")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Calls TriggerLogging once each time the clock hour changes; if the last run was in hour 13
    ''' and it is now 14, logging triggers and 14 is stored. The timer's interval and start are left
    ''' to the caller.
    ''' </summary>
    Private Sub tmrLogging_Tick(sender As Object, e As EventArgs) Handles tmrLogging.Tick
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception
        Dim CurTime As Date = Now
        Static HrLast As Integer = -1

        If LogHrLast <> Now.Hour Then
            TriggerLogging()
            LogHrLast = CurTime.Hour
        End If
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Advances one minute at a time until the minute is divisible by Increment, zeroing seconds by
    ''' formatting. A minute exactly equal to Increment is pushed once first, so 10:15 with 15
    ''' becomes 10:30, and 10:07 becomes 10:15:00. A minute already divisible, such as 10:30:45 with
    ''' 15, is returned unchanged with its seconds. An Increment of 0 raises in Mod.
    ''' </summary>
    Function RoundUp(ByVal TheDate As DateTime, ByVal Increment As Integer) As DateTime
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception

        If TheDate.Minute = Increment Then
            TheDate = TheDate.AddMinutes(1).ToString("yyyy-MM-dd HH:mm:00")
        End If
        Do While TheDate.Minute Mod Increment <> 0
            TheDate = TheDate.AddMinutes(1).ToString("yyyy-MM-dd HH:mm:00")
        Loop
        Return (TheDate)
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Function

    Private Sub bkgStats_DoWork(sender As Object, e As DoWorkEventArgs) Handles bkgStats.DoWork
        If Not AppHelpers.IsDebugMode() Then On Error Resume Next
        Dim Stats As _Stats
        ' Runs until cancelled, reporting every 30 seconds. Because the sleep cannot be
        ' interrupted, a cancellation can take up to 30 seconds to be seen.
        Do While bkgStats IsNot Nothing AndAlso Not bkgStats.CancellationPending
            If AppHelpers.DisplayOnAir Then
                ' The arguments are passed peak first, then current, matching the P and C
                ' parameters.
                GetStatsFromShoutcastIcecast(Stats.PeakListeners, Stats.CurrentListeners)
                bkgStats.ReportProgress(10, Stats)
            Else
                Stats.CurrentListeners = 0
                Stats.PeakListeners = 0
                bkgStats.ReportProgress(10, Stats)
            End If
            AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
            Threading.Thread.Sleep(30000)
        Loop
    End Sub

    ''' <summary>
    ''' Runs on the creating thread and forwards the counts as GotStats.
    ''' </summary>
    Private Sub bkgStats_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bkgStats.ProgressChanged
        Dim Stats As _Stats = e.UserState
        Statistics(Stats)
    End Sub

    ''' <summary>
    ''' Every 5 seconds while casting, it restarts the cast when the encoder has stopped, or, with
    ''' CheckIpEnable, when the server host now resolves to a different address. StartCasting runs
    ''' on this worker's thread; its own RunWorkerAsync call is skipped because this worker is still
    ''' busy.
    ''' </summary>
    Private Sub bkgCheckConnection_DoWork(ByVal sender As System.Object, ByVal e As DoWorkEventArgs) Handles bkgCheckConnection.DoWork
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception

        While bkgCheckConnection.CancellationPending = False And CastingStatus <> 0
            Threading.Thread.Sleep(5000)
            If Not bkgCheckConnection.CancellationPending And CastingStatus <> 0 Then
                If BassEnc.BASS_Encode_IsActive(CastEncoder) = BASSActive.BASS_ACTIVE_STOPPED Then
                    bkgCheckConnection.ReportProgress(10, Description & " Encoder has stopped. Trying to reconnect...")
                    StartCasting(AppHelpers.MixerChannel)
                ElseIf CheckIpEnable Then
                    Dim CurrentIP As String = GetWebserverIP(StreamURL)
                    If CurrentIP <> LastWebserverIP Then
                        bkgCheckConnection.ReportProgress(10, Description & " IP has changed from " & LastWebserverIP & " to " & CurrentIP & ". Forcing reconnect...")
                        LastWebserverIP = CurrentIP
                        StartCasting(AppHelpers.MixerChannel)
                    End If
                End If
            End If
        End While
Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Every 500 ms while casting, it re-reads the meta settings. When capture option 1 is chosen
    ''' and the file's write time differs from the last one sent, it builds a title and sends it
    ''' through SetTitle. tdMetaFile is updated only after a send, so a file that fails to read is
    ''' retried on the next pass.
    ''' </summary>
    Private Sub bkgMetaFile_DoWork(ByVal sender As System.Object, ByVal e As DoWorkEventArgs) Handles bkgMetaFile.DoWork
        While bkgMetaFile.CancellationPending = False And CastingStatus <> 0

            Dim Meta As String = AppHelpers.ReadSetting("Settings", "MetaFile", "")

            If DontSendMeta = False Then
                If Val(AppHelpers.ReadSetting("Settings", "MetaCaptureOption", 0)) = 1 Then
                    If File.Exists(Meta) Then
                        Dim tdModDate As Date = File.GetLastWriteTime(Meta)

                        If tdModDate <> tdMetaFile Then
                            Try
                                Dim strMeta As String = ""
                                ' Uses either the first line alone or all lines joined with the
                                ' separator setting; lines "Artist" and "Title" with "-" give
                                ' "Artist-Title".
                                If AppHelpers.ReadSetting("Settings", "MetaFirstLine", 0) Then
                                    Dim LineOneRead As IEnumerable(Of String) = File.ReadLines(Meta, System.Text.Encoding.UTF8)
                                    If LineOneRead.Count > 0 Then
                                        strMeta = LineOneRead(0)
                                    End If
                                Else
                                    Dim MetaAll As String() = File.ReadAllLines(Meta, System.Text.Encoding.UTF8)
                                    For x As Integer = 0 To MetaAll.Count - 1
                                        strMeta += MetaAll(x) & IIf(x < MetaAll.Count - 1, AppHelpers.ReadSetting("Settings", "MetaFileSeperator", "-"), "")
                                    Next
                                End If

                                ' Reversing swaps the first two parts and drops the rest; "A-B-C"
                                ' with separator "-" becomes "B-A".
                                If AppHelpers.ReadSetting("Settings", "MetaFileReverse", False) Then
                                    Dim ary As String() = strMeta.Split(AppHelpers.ReadSetting("Settings", "MetaFileSeperator", "-").ToString().Trim())
                                    If UBound(ary) > 0 Then
                                        strMeta = ary(1) & AppHelpers.ReadSetting("Settings", "MetaFileSeperator", "-") & ary(0)
                                    End If
                                End If

                                bkgMetaFile.ReportProgress(10, Description & " Meta Sent '" & strMeta & "'")
                                SetTitle(strMeta)

                                tdMetaFile = tdModDate
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
            End If
            Threading.Thread.Sleep(500)
        End While
    End Sub

    ''' <summary>
    ''' Checks every 9 seconds until cancelled and starts the test tone whenever AppHelpers reports
    ''' one is due.
    ''' </summary>
    Private Sub bkgSample_DoWork(ByVal sender As System.Object, ByVal e As DoWorkEventArgs) Handles bkgSample.DoWork
        If Not AppHelpers.IsDebugMode() Then On Error GoTo Catch_Exception

        Do While bkgSample.CancellationPending = False
            Threading.Thread.Sleep(9000)
            If AppHelpers.SampleToneDue() Then
                StartTestTone()
            End If
        Loop

Catch_Exception:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Both progress handlers run on the creating thread and turn worker reports into Message
    ''' events.
    ''' </summary>
    Private Sub bkgMetaFile_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles bkgMetaFile.ProgressChanged
        RaiseEvent Message(e.UserState.ToString())
    End Sub
    Private Sub bkgCheckConnection_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bkgCheckConnection.ProgressChanged
        RaiseEvent Message(e.UserState.ToString())
    End Sub

    ''' <summary>
    ''' DisposeProc runs only when called with disposing True and only on the first call; bDisposed
    ''' is set either way.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not bDisposed Then
            If disposing Then
                DisposeProc()
            End If
        End If
        bDisposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

    ''' <summary>
    ''' Pairs a display name with an integer; ToString returns the name, so list controls show the
    ''' name and GetValue returns the number.
    ''' </summary>
    Private Class NamedValue
        Private m_Name As String
        Private m_Value As Integer

        Public Sub New(name As String, value As Integer)
            m_Name = name
            m_Value = value
        End Sub

        Public Overrides Function ToString() As String
            Return m_Name
        End Function

        Public Function GetValue() As Integer
            Return m_Value
        End Function
    End Class

    ''' <summary>
    ''' Carries one level reading from the worker thread to its ProgressChanged handler through
    ''' ReportProgress.
    ''' </summary>
    Private Class LevelSample
        Public LeftLevel As Integer = 0
        Public RightLevel As Integer = 0
        Public Reserved As Integer = 0
    End Class
End Class
