' Manages audio for the main form: playing a looping emergency file, starting encoder monitoring,
' and saving or laying out the encoder list. The emergency file moves through four stages.
' StartEmergencyFile opens the stream paused on the configured DirectSound, WASAPI or ASIO output.
' PlayEmergencyFile unpauses it and sets it to loop. FadeEmergencyFile slides its volume to zero.
' StopPlayback frees the stream and any handler. These methods share _emergencyStream, where zero
' means no stream, and the WASAPI and ASIO handler fields. Encoder settings move between Encoder
' objects and encoders.xml by reflecting over the Encoder's public fields.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Un4seen.Bass
Imports Un4seen.BassAsio
Imports Un4seen.BassWasapi
Imports DevExpress.XtraEditors
Imports AppHost

Partial Public Class frmMainNew
    Inherits XtraForm

    ''' <summary>
    ''' Encoder control currently chosen in pnlEncoders; RemoveEncoderControl removes it and clears
    ''' this field.
    ''' </summary>
    Private _selectedEncoder As ctlEncoder
    Private _logNoProcessing As Boolean
    Private _wasapiHandler As BassWasapiHandler
    ''' <summary>
    ''' ASIO output handler for the emergency stream; Nothing whenever ASIO playback is not
    ''' prepared.
    ''' </summary>
    Private _asioHandler As BassAsioHandler
    ''' <summary>
    ''' ASIO output channel the handler is built on; _asioChannel2 is joined to it to form the
    ''' stereo pair.
    ''' </summary>
    Private _asioChannel1 As Integer
    Private _asioChannel2 As Integer
    ''' <summary>
    ''' BASS handle of the emergency file stream; zero means no stream is open, and StopPlayback
    ''' resets it to zero.
    ''' </summary>
    Private _emergencyStream As Integer
    ''' <summary>
    ''' Handle of the one-time slide sync set by FadeEmergencyFile, removed again in StopPlayback.
    ''' </summary>
    Private _emergencySyncHandle As Integer
    Private _fadingOutEmergencyFile As Boolean
    ''' <summary>
    ''' Delegate handed to BASS for the fade-end sync; keeping it in a field keeps it reachable
    ''' while native code may still call it.
    ''' </summary>
    Private _endSyncCallback As SYNCPROC
    Public WithEvents MainEncoder As Encoder

    ''' <summary>
    ''' Decides whether a port is in use by trying a TCP connection to the local loopback address; a
    ''' successful connect means something is listening.
    ''' </summary>
    Private Function IsPortInUse(port As Integer) As Boolean
        Dim client As System.Net.Sockets.TcpClient = Nothing
        Try
            client = New System.Net.Sockets.TcpClient("127.0.0.1", port)
            Return True
        Catch ex As System.Net.Sockets.SocketException
            ' A refused or failed connection raises SocketException, which is read as the port
            ' being free.
            Return False
        Finally
            If client IsNot Nothing Then
                ' Closes the probe connection on both outcomes so no socket is left open.
                client.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Opens the emergency file on the configured play device but leaves it paused or unplayed;
    ''' PlayEmergencyFile starts it, and it calls this method first when no stream exists yet.
    ''' </summary>
    Private Sub StartEmergencyFile()
        If Not AppHelpers.IsDebugMode() Then
            ' Outside debug mode, errors are skipped line by line so a device problem cannot stop
            ' the caller; in debug mode they propagate.
            On Error Resume Next
        End If
        Dim fileName As String = AppHelpers.ReadSetting("Settings", "EmergencyFile", "")
        ' The configured file name may carry a date part, shifted by the stored offset and
        ' interval, so the file actually played can change from day to day.
        fileName = AppHelpers.ApplyDateToFileName(fileName, AppHelpers.ReadSetting("Settings", "EmergencyFileDateAdd", "0"), AppHelpers.ReadSetting("Settings", "EmergencyFileDateAddInterval", "0"))
        ' When the file is missing, nothing is opened and _emergencyStream stays as it was.
        If IO.File.Exists(fileName) Then
            Dim paramPlayDevice As Integer = AppHelpers.ReadSetting("Settings", "PlayDevice", -1)
            Select Case AppHelpers.ReadSetting("Settings", "PlayDeviceType", 0)
                Case Encoder._DeviceType.DirectSound
                    Bass.BASS_Init(paramPlayDevice, 48000, BASSInit.BASS_DEVICE_DSOUND, Me.Handle)
                    Bass.BASS_SetDevice(paramPlayDevice)
                    ' DirectSound uses a normal playable stream on the BASS device; a zero handle
                    ' means the open failed, and StopPlayback clears any partial state.
                    _emergencyStream = Bass.BASS_StreamCreateFile(fileName, 0, 0, BASSFlag.BASS_SAMPLE_SOFTWARE)
                    If _emergencyStream = 0 Then
                        StopPlayback()
                    End If
                Case Encoder._DeviceType.WASAPI
                    ' WASAPI and ASIO need a decoding stream, because their handlers pull the
                    ' samples rather than BASS playing them.
                    _emergencyStream = Bass.BASS_StreamCreateFile(fileName, 0, 0, BASSFlag.BASS_STREAM_DECODE Or BASSFlag.BASS_SAMPLE_SOFTWARE)
                    _wasapiHandler = New BassWasapiHandler(paramPlayDevice, False, 48000, 2, 0, 0)
                    _wasapiHandler.Init(False)
                    _wasapiHandler.Start()
                    ' The handler is started and then paused at once, so output is ready but
                    ' silent until PlayEmergencyFile unpauses it.
                    _wasapiHandler.Pause(True)
                    If _emergencyStream <> 0 Then
                        _wasapiHandler.AddOutputSource(_emergencyStream, BASSFlag.BASS_DEFAULT)
                    Else
                        StopPlayback()
                    End If
                Case Encoder._DeviceType.ASIO
                    _emergencyStream = Bass.BASS_StreamCreateFile(fileName, 0, 0, BASSFlag.BASS_STREAM_DECODE Or BASSFlag.BASS_SAMPLE_SOFTWARE)
                    If _emergencyStream <> 0 Then
                        _asioChannel1 = AppHelpers.ReadSetting("Settings", "PlayASIOChannel1", 0)
                        _asioChannel2 = AppHelpers.ReadSetting("Settings", "PlayASIOChannel2", 0)
                        ' If ASIO is already initialised, Init fails, and the code then only
                        ' selects the existing device.
                        If Not BassAsio.BASS_ASIO_Init(paramPlayDevice, BASSASIOInit.BASS_ASIO_THREAD) Then BassAsio.BASS_ASIO_SetDevice(paramPlayDevice)
                        _asioHandler = New BassAsioHandler(False, paramPlayDevice, _asioChannel1, 2, BASSASIOFormat.BASS_ASIO_FORMAT_FLOAT, -1)
                        ' Joins the second channel to the first so both play the stream's two
                        ' channels.
                        BassAsio.BASS_ASIO_ChannelJoin(False, _asioChannel2, _asioChannel1)
                        _asioHandler.AssignOutputChannel(_emergencyStream)
                        _asioHandler.Start(0, 0)
                        _asioHandler.Pause(True)
                    Else
                        StopPlayback()
                    End If
            End Select
            Bass.BASS_SetDevice(0)  'set output to zero
        End If
    End Sub

    Private Sub PlayEmergencyFile()
        If Not AppHelpers.IsDebugMode() Then
            On Error Resume Next
        End If
        ' Does nothing unless the PlayToDevice setting is on.
        If AppHelpers.ReadSetting("Settings", "PlayToDevice", 0) Then
            If _emergencyStream = 0 Then StartEmergencyFile()
            Select Case AppHelpers.ReadSetting("Settings", "PlayDeviceType", 0)
                Case Encoder._DeviceType.DirectSound
                    Bass.BASS_ChannelPlay(_emergencyStream, False)
                Case Encoder._DeviceType.WASAPI
                    ' For WASAPI and ASIO, the handler must exist, so a failed StartEmergencyFile
                    ' leaves playback off.
                    If _wasapiHandler IsNot Nothing Then
                        _wasapiHandler.Pause(False)
                        Bass.BASS_ChannelPlay(_emergencyStream, False)
                    End If
                Case Encoder._DeviceType.ASIO
                    If _asioHandler IsNot Nothing Then
                        _asioHandler.Pause(False)
                        Bass.BASS_ChannelPlay(_emergencyStream, False)
                    End If
            End Select
            ' Sets the loop flag so the file repeats until FadeEmergencyFile or StopPlayback ends
            ' it.
            Bass.BASS_ChannelFlags(_emergencyStream, BASSFlag.BASS_DEFAULT Or BASSFlag.BASS_SAMPLE_LOOP, BASSFlag.BASS_DEFAULT Or BASSFlag.BASS_SAMPLE_LOOP)
        End If
    End Sub

    ''' <summary>
    ''' Starts a two-second fade to silence instead of cutting the audio; with no open stream, it
    ''' goes straight to StopPlayback.
    ''' </summary>
    Public Sub FadeEmergencyFile()
        If Not AppHelpers.IsDebugMode() Then
            On Error Resume Next
        End If
        If _emergencyStream <> 0 Then
            _fadingOutEmergencyFile = True
            ' A one-time slide sync makes BASS call _endSyncCallback once the volume slide ends,
            ' so the stop can happen after the fade.
            _emergencySyncHandle = Bass.BASS_ChannelSetSync(_emergencyStream, BASSSync.BASS_SYNC_SLIDE Or BASSSync.BASS_SYNC_ONETIME, 0, _endSyncCallback, IntPtr.Zero)
            Bass.BASS_ChannelSlideAttribute(_emergencyStream, BASSAttribute.BASS_ATTRIB_VOL, 0, 2000)
        Else
            StopPlayback()
        End If
    End Sub

    ''' <summary>
    ''' Frees every emergency playback resource and can be called repeatedly, since each part is
    ''' guarded and reset.
    ''' </summary>
    Private Sub StopPlayback()
        If Not AppHelpers.IsDebugMode() Then
            On Error Resume Next
        End If
        If _emergencyStream <> 0 Then
            ' The sync is removed before the stream is freed, so the fade callback cannot fire for
            ' a stream that is being torn down.
            Bass.BASS_ChannelRemoveSync(_emergencyStream, _emergencySyncHandle)
            Bass.BASS_ChannelStop(_emergencyStream)
            Bass.BASS_StreamFree(_emergencyStream)
            _emergencyStream = 0
        End If
        If _wasapiHandler IsNot Nothing Then
            _wasapiHandler.Stop()
            _wasapiHandler.Dispose()
            _wasapiHandler = Nothing
        End If
        If _asioHandler IsNot Nothing Then
            _asioHandler.Stop()
            _asioHandler.Dispose()
            _asioHandler = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the device index whose name matches, ignoring case, for the given device type and
    ''' direction; the result is 1 when nothing matches.
    ''' </summary>
    Private Function FindDeviceIndex(name As String, inputDevice As Boolean, deviceType As Integer) As Integer
        Dim pDevIndex As Integer = 1
        Select Case deviceType
            Case Encoder._DeviceType.DirectSound
                If inputDevice Then
                    For i = 0 To Bass.BASS_RecordGetDeviceCount() - 1
                        Dim devName As String = Bass.BASS_RecordGetDeviceInfo(i).name
                        If devName.ToLower = name.ToLower Then
                            pDevIndex = i
                            Exit For
                        End If
                    Next
                Else
                    ' DirectSound output starts at index 1, so BASS device 0 is never returned by
                    ' a name match.
                    For i = 1 To Bass.BASS_GetDeviceCount() - 1 'start with 1
                        Dim devName As String = Bass.BASS_GetDeviceInfo(i).name
                        If devName.ToLower = name.ToLower Then
                            pDevIndex = i
                            Exit For
                        End If
                    Next
                End If
            Case Encoder._DeviceType.WASAPI
                Dim dev As BASS_WASAPI_DEVICEINFO
                For i = 0 To BassWasapi.BASS_WASAPI_GetDeviceCount - 1
                    dev = BassWasapi.BASS_WASAPI_GetDeviceInfo(i)
                    If inputDevice Then
                        ' WASAPI input matches only enabled, non-loopback capture devices.
                        If dev.IsEnabled AndAlso dev.IsInput AndAlso Not dev.IsLoopback Then
                            If dev.name.ToLower = name.ToLower Then
                                pDevIndex = i
                                Exit For
                            End If
                        End If
                    Else
                        'search loopback
                        If dev.IsEnabled AndAlso dev.IsLoopback Then
                            If dev.name.ToLower = name.ToLower Then
                                pDevIndex = i
                                Exit For
                            End If
                        End If
                    End If
                Next
            Case Encoder._DeviceType.ASIO
                Dim devIndex As Integer = 0
                Dim devInfo As BASS_ASIO_DEVICEINFO = New BASS_ASIO_DEVICEINFO()
                ' Walks ASIO indexes upward until GetDeviceInfo returns Nothing; the starting
                ' object only lets the loop begin.
                While (Not devInfo Is Nothing)
                    devInfo = BassAsio.BASS_ASIO_GetDeviceInfo(devIndex)
                    If Not devInfo Is Nothing AndAlso devInfo.name.ToLower = name.ToLower Then
                        pDevIndex = devIndex
                        Exit While
                    End If
                    devIndex += 1
                End While
        End Select
        Return pDevIndex
    End Function

    ''' <summary>
    ''' Loads all device, logging and silence settings into MainEncoder and starts level monitoring;
    ''' passing bIsEmerg as True skips creating the DSP.
    ''' </summary>
    Private Sub StartEncoderMonitoring(Optional bIsEmerg As Boolean = False)
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo Err1
        End If
        With MainEncoder
            .InputDeviceIndex = AppHelpers.ReadSetting("Settings", "Capture", 0)
            .DeviceType = AppHelpers.ReadSetting("Settings", "DeviceType", 0)
            If AppHelpers.ReadSetting("Settings", "DeviceName", "") <> "" Then
                ' A stored device name takes priority over the stored index, so the device is
                ' still found if the indexes change; a Capture value of 0 makes the search look at
                ' input devices.
                .DeviceIndex = FindDeviceIndex(AppHelpers.ReadSetting("Settings", "DeviceName", ""), .InputDeviceIndex = 0, .DeviceType)
            Else
                .DeviceIndex = AppHelpers.ReadSetting("Settings", "Device", 0)
            End If
            .ASIOChannel1 = AppHelpers.ReadSetting("Settings", "ASIOChannel1", 0)
            .ASIOChannel2 = AppHelpers.ReadSetting("Settings", "ASIOChannel2", 0)

            ' These shared values are zeroed before StartMonitoring receives them, so a zero left
            ' afterwards means no mixer channel is set.
            AppHelpers.MixerChannel = 0
            AppHelpers.MixerChannelNoDsp = 0
            AppHelpers.SampleRate = 0

            .StartMonitoring(AppHelpers.MixerChannel, AppHelpers.SampleRate, AppHelpers.MixerChannelNoDsp)
            .StartMonitoringLevels()
            .MonitorLevels = True
            If AppHelpers.MixerChannel <> 0 Then
                ' The DSP is created only when a mixer channel exists, UseDSP is on, and this is
                ' not an emergency start.
                If Not bIsEmerg AndAlso AppHelpers.ReadSetting("Settings", "UseDSP", 0) Then AppHelpers.CreateDsp()
            End If
            If AppHelpers.ReadSetting("Settings", "LogWhenCasting", 0) Then
                .LogPath = AppHelpers.ReadSetting("Settings", "LogPath", "")
                .LogToFileType = AppHelpers.ReadSetting("Settings", "LogToFileType", 0)
                .LogBitrate = Val(AppHelpers.ReadSetting("Settings", "LogBitrate", 128))
                .LogFrequency = Val(AppHelpers.ReadSetting("Settings", "LogFrequency", 44100))
                .LogBits = Val(AppHelpers.ReadSetting("Settings", "LogBits", 16))
                .LogChannels = Val(AppHelpers.ReadSetting("Settings", "LogChannels", 2))
                .LogSchedule = AppHelpers.ParseLogSchedule(AppHelpers.ReadSetting("Settings", "LogSchedule", My.Settings.LogSchedule))
                _logNoProcessing = AppHelpers.ReadSetting("Settings", "LogNoProcessing", False)
                ' The log split timer starts only when logging is enabled, after the log format
                ' and schedule have been set.
                StartLogSplitTimer()
            End If
            ' Converts the threshold from a percentage to a 16-bit sample amplitude; for example,
            ' 10 gives 10 / 100 * 32767 = 3276.7.
            .SilenceThreshold = (AppHelpers.ReadSetting("Settings", "SilenceThreshold", 0) / 100) * 32767
            .SilenceLength = AppHelpers.ReadSetting("Settings", "SilenceLength", 5)
            .EmergencyFile = AppHelpers.ReadSetting("Settings", "EmergencyFile", "")
            .OnSilenceEmergencyFile = AppHelpers.ReadSetting("Settings", "OnSilenceEmergencyFile", 0)
            .OnSilenceEmail = AppHelpers.ReadSetting("Settings", "EmailSilence", 0)
            ' Silence detection runs when either silence action is configured, the emergency file
            ' or the e-mail.
            .SilenceDetection = CBool(AppHelpers.ReadSetting("Settings", "OnSilenceEmergencyFile", 0)) Or CBool(AppHelpers.ReadSetting("Settings", "EmailSilence", 0))
            AppHelpers.WriteLog("Monitoring Audio Devices", True, True)
        End With
Err1:   AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name + " (" + System.Reflection.MethodBase.GetCurrentMethod().Name + ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Reapplies only the silence settings to the running MainEncoder, without restarting
    ''' monitoring; the values match those in StartEncoderMonitoring.
    ''' </summary>
    Public Sub ApplySilenceSettingsRemotely()
        With MainEncoder
            'SILENCE SETTINGS
            .SilenceThreshold = (AppHelpers.ReadSetting("Settings", "SilenceThreshold", 0) / 100) * 32767
            .SilenceLength = AppHelpers.ReadSetting("Settings", "SilenceLength", 5)
            .EmergencyFile = AppHelpers.ReadSetting("Settings", "EmergencyFile", "")
            .OnSilenceEmergencyFile = AppHelpers.ReadSetting("Settings", "OnSilenceEmergencyFile", 0)
            .OnSilenceEmail = AppHelpers.ReadSetting("Settings", "EmailSilence", 0)
            .SilenceDetection = CBool(AppHelpers.ReadSetting("Settings", "OnSilenceEmergencyFile", 0)) Or CBool(AppHelpers.ReadSetting("Settings", "EmailSilence", 0))
        End With
    End Sub

    ''' <summary>
    ''' Sets the public field of paramEncoder whose name exactly equals propName; if no field
    ''' matches, nothing changes.
    ''' </summary>
    Private Sub SetEncoderSetting(propName As String, value As Object, ByRef paramEncoder As Encoder)
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo Err1
        End If
        Dim fields = paramEncoder.GetType().GetFields()
        For Each fld As System.Reflection.FieldInfo In fields
            If fld.IsPublic Then
                If fld.Name = propName Then
                    Select Case fld.Name
                        Case "LogSchedule"
                            ' LogSchedule is set through SetLogSchedule from its string form
                            ' instead of a direct field assignment.
                            paramEncoder.SetLogSchedule(CStr(value))
                        Case Else
                            CallByName(paramEncoder, fld.Name, CallType.Set, value) 'assign prop value
                    End Select
                End If
            End If
        Next
Err1:   AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name + " (" + System.Reflection.MethodBase.GetCurrentMethod().Name + ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Writes every encoder in pnlEncoders to the profile's encoders.xml, one Encoder element each,
    ''' in panel order; profile 3, for example, writes 3_encoders.xml, while profile 1 writes
    ''' encoders.xml.
    ''' </summary>
    Public Sub SaveEncoders()
        If Not AppHelpers.IsDebugMode() Then
            On Error Resume Next
        End If
        Dim settings As XmlWriterSettings = New XmlWriterSettings()
        settings.Indent = True
        Dim writer As XmlWriter = XmlWriter.Create(AppHelpers.ModuleSetting("Encoders") & "\" & If(AppHelpers.ProfileNumber > 1, AppHelpers.ProfileNumber & "_", "") & "encoders.xml", settings)
        With writer
            .WriteStartDocument()
            .WriteComment("XML Database.")
            .WriteStartElement("Data")
            For Each ctrl As ctlEncoder In pnlEncoders.Controls
                .WriteStartElement("Encoder")
                Dim fields = ctrl.Encoder.GetType().GetFields(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public)
                For Each fld As System.Reflection.FieldInfo In fields
                    ' Characters that are not allowed are stripped from the field name before it
                    ' becomes an XML element name; a name left empty is skipped below.
                    Dim fieldName As String = Regex.Replace(fld.Name.ToString(), "[^a-zA-Z0-9\\:_\- ]", "")
                    If fld.IsPublic Then
                        ' Devices and ASIOChannels are never saved.
                        If fieldName <> "Devices" AndAlso fieldName <> "ASIOChannels" AndAlso fieldName <> "" Then
                            .WriteStartElement(fieldName)
                            Select Case fieldName
                                Case "LogSchedule"
                                    ' Enum and schedule fields are written as integers or their
                                    ' schedule string, so SetEncoderSetting can read them back as
                                    ' plain values.
                                    .WriteString(ctrl.Encoder.GetLogSchedule().ToString())
                                Case "CastAs"
                                    .WriteString(CInt(ctrl.Encoder.CastAs).ToString())
                                Case "LogToFileType"
                                    .WriteString(CInt(ctrl.Encoder.LogToFileType).ToString())
                                Case "DeviceType"
                                    .WriteString(CInt(ctrl.Encoder.DeviceType).ToString())
                                Case "ServerType"
                                    .WriteString(CInt(ctrl.Encoder.ServerType).ToString())
                                Case Else
                                    ' Every other public field is saved as its ToString text.
                                    .WriteString(fld.GetValue(ctrl.Encoder).ToString())
                            End Select
                            .WriteEndElement()
                        End If
                    End If
                Next
                .WriteEndElement() 'Encoder
            Next
            .WriteEndDocument()
            .Close()
        End With
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name + " (" + System.Reflection.MethodBase.GetCurrentMethod().Name + ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Stacks the encoder controls in 76-pixel rows, counted from the panel's current scroll
    ''' offset, and alternates their shading; for example, index 2 with a scroll Y of -40 gets Top
    ''' 152 - 40 = 112.
    ''' </summary>
    Private Sub LayoutEncoderControls()
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo Err1
        End If
        Dim i = 0
        For Each ctrl As ctlEncoder In pnlEncoders.Controls
            ctrl.Top = (i * 76) + pnlEncoders.AutoScrollPosition.Y
            ' Odd rows get #222222 and even rows get #272727.
            ctrl.BackColor = ColorTranslator.FromHtml(IIf(i Mod 2, "#222222", "#272727"))
            i += 1
        Next
Err1:   AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name + " (" + System.Reflection.MethodBase.GetCurrentMethod().Name + ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Deletes the selected encoder control, closes the gap it leaves, and saves the list so
    ''' encoders.xml matches the panel.
    ''' </summary>
    Private Sub RemoveEncoderControl()
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo Err1
        End If
        If _selectedEncoder IsNot Nothing Then
            pnlEncoders.Controls.Remove(_selectedEncoder)
            LayoutEncoderControls()
            _selectedEncoder = Nothing
            SaveEncoders()
        End If
Err1:   AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name + " (" + System.Reflection.MethodBase.GetCurrentMethod().Name + ")", False, "", False)
    End Sub

End Class
