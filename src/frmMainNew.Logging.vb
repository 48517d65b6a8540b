' Records the program's audio output to scheduled log files, sends silence and audio-returned
' emails, moves settings out of an old install folder, switches encoder controls on, writes a
' failure status page and starts or stops two local socket servers. StartLogging tears down the
' previous encoder, mixer and split, then pulls a decoding split of one of the two source mixers
' into a fresh mixer. If the current weekday and hour are scheduled and the log folder exists, it
' attaches an encoder that writes a timestamped file. Silence events go through
' HandleSilenceChanged to one of two email senders, and each sender checks the EmailSilence
' setting again. Outside debug mode most methods jump on error to a label that calls LogError.
Imports Un4seen.Bass
Imports Un4seen.Bass.AddOn.Enc
Imports Un4seen.Bass.AddOn.Mix
Imports DevExpress.XtraEditors
Imports AppHost

Partial Public Class frmMainNew
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Each call starts a new log file and discards the previous one. The order matters: the
    ''' encoder must stop before the mixer it reads from is freed, and the mixer before the split it
    ''' pulls from.
    ''' </summary>
    Private Sub StartLogging(Optional e As Boolean = False)

        If Not AppHelpers.IsDebugMode() Then
            ' The error handler is installed only when IsDebugMode is false; otherwise errors
            ' propagate to the caller.
            On Error GoTo ErrorHandler
        End If

        ' The handles are not cleared here because every one of them is reassigned below.
        If _encoderHandle <> Nothing Then BassEnc.BASS_Encode_StopEx(_encoderHandle, True)
        ' The previous file's mixer and split are freed, so each split leaves nothing behind.
        If _mixerChannelHandle <> Nothing Then Bass.BASS_StreamFree(_mixerChannelHandle)
        If _mainStreamHandle <> Nothing Then Bass.BASS_StreamFree(_mainStreamHandle)

        ' Builds the base path with no extension: trailing backslashes are trimmed from LogPath
        ' and exactly one is added, then a yyyyMMdd-HHmmss timestamp. Each format branch adds its
        ' own extension.
        Dim logFilename As String = AppHelpers.ReadSetting("Settings", "LogPath", "").ToString.TrimEnd("\"c) & "\" & Now.ToString("yyyyMMdd-HHmmss")

        ' These checks only write a warning; the split and mixer are still built on the zero
        ' handle.
        If AppHelpers.MixerChannel = Nothing Then
            AppHelpers.WriteLog("TheMixerChan is 0 so logging file will be blank", True, False)
        End If

        If AppHelpers.MixerChannelNoDsp = Nothing Then
            AppHelpers.WriteLog("TheMixerChanNoDSP is 0 so logging file will be blank", True, False)
        End If

        ' The split is created with the DECODE flag, so it produces data only when the new mixer
        ' pulls from it. With _logNoProcessing the log takes the mixer before DSP; otherwise it
        ' takes the processed one.
        If _logNoProcessing Then
            _mainStreamHandle = BassMix.BASS_Split_StreamCreate(AppHelpers.MixerChannelNoDsp, BASSFlag.BASS_STREAM_DECODE, Nothing)
        Else
            _mainStreamHandle = BassMix.BASS_Split_StreamCreate(AppHelpers.MixerChannel, BASSFlag.BASS_STREAM_DECODE, Nothing)
        End If

        ' Val turns a non-numeric setting into 0 rather than raising an error.
        Dim logBitrate As Integer = Val(AppHelpers.ReadSetting("Settings", "LogBitrate", 128))
        Dim logFrequency As Integer = Val(AppHelpers.ReadSetting("Settings", "LogFrequency", 44100))
        Dim logBits As Integer = Val(AppHelpers.ReadSetting("Settings", "LogBits", 16))
        Dim logChans As Integer = Val(AppHelpers.ReadSetting("Settings", "LogChannels", 2))

        ' The schedule holds 7 days by 24 hours and is replaced by the parsed setting further
        ' down. chanCnt and bits stay at 2 and 16 because the external encoders always receive
        ' stereo 16-bit PCM from the stereo mixer through the FP_16BIT flag.
        Dim LogSchedule(6, 23) As Boolean
        Dim chanCnt As Integer = 2
        Dim bits As Integer = 16

        ' The mixer runs at the log's rate, in stereo; mono logs rely on the DOWNMIX flag below.
        _mixerChannelHandle = BassMix.BASS_Mixer_StreamCreate(logFrequency, 2, BASSFlag.BASS_DEFAULT)

        If logChans = 1 Then
            BassMix.BASS_Mixer_StreamAddChannel(_mixerChannelHandle, _mainStreamHandle, BASSFlag.BASS_MIXER_DOWNMIX)
        Else
            BassMix.BASS_Mixer_StreamAddChannel(_mixerChannelHandle, _mainStreamHandle, BASSFlag.BASS_DEFAULT)
        End If

        ' The mixer starts playing before the schedule is checked, and the else branch frees it
        ' again when no log is due.
        Bass.BASS_ChannelPlay(_mixerChannelHandle, False)

        LogSchedule = AppHelpers.ParseLogSchedule(AppHelpers.ReadSetting("Settings", "LogSchedule", My.Settings.LogSchedule))

        Dim dayVal As Integer = 0

        ' .NET numbers Sunday as 0, but schedule row 0 is Monday, so each day is remapped; for
        ' example Sunday becomes 6 and Wednesday becomes 2.
        Select Case Now().DayOfWeek
            Case DayOfWeek.Monday
                dayVal = 0
            Case DayOfWeek.Tuesday
                dayVal = 1
            Case DayOfWeek.Wednesday
                dayVal = 2
            Case DayOfWeek.Thursday
                dayVal = 3
            Case DayOfWeek.Friday
                dayVal = 4
            Case DayOfWeek.Saturday
                dayVal = 5
            Case DayOfWeek.Sunday
                dayVal = 6
        End Select

        ' On a Wednesday at 14:xx this reads LogSchedule(2, 14). Both the hour slot and the
        ' existence of the target folder are required; otherwise the mixer and split are freed.
        If LogSchedule(dayVal, Now().Hour) = True AndAlso System.IO.Directory.Exists(IO.Path.GetDirectoryName(logFilename)) Then

            _logStartTime = Now

            ' If the stored type matches none of the cases, no encoder is started and the mixer
            ' stays set up.
            Select Case AppHelpers.ReadSetting("Settings", "LogToFileType", 0)
                Case Encoder._LogAs.MP3

                    ' lame takes the sample rate in kHz: 11025 gives "11.0", 22050 gives "22.1",
                    ' and any other rate is divided by 1000, so 44100 gives 44.1 and 48000 gives
                    ' 48.
                    Dim srate As String = ""
                    Select Case logFrequency
                        Case 11025 : srate = "11.0"
                        Case 22050 : srate = "22.1"
                        Case Else : srate = logFrequency / 1000
                    End Select

                    logFilename = AppHelpers.PrepareFilename(logFilename & ".mp3")

                    ' lame reads raw PCM (-r) from stdin ("-"); the mode is m for a mono log and s
                    ' otherwise. NOHEAD keeps BASS from sending a WAV header to the raw input.
                    _encoderHandle = BassEnc.BASS_Encode_Start(_mixerChannelHandle, "lame.exe -r -s " & srate & " -b " & logBitrate & " -a -m " & IIf(logChans = 1, "m", "s") & " - """ & logFilename & """", BASSEncode.BASS_ENCODE_NOHEAD Or BASSEncode.BASS_ENCODE_FP_16BIT, Nothing, IntPtr.Zero)

                Case Encoder._LogAs.WAV

                    logFilename = AppHelpers.PrepareFilename(logFilename & ".wav")

                    ' WAV is written by BASS itself straight to the file, with a header and no
                    ' external program.
                    _encoderHandle = BassEnc.BASS_Encode_Start(_mixerChannelHandle, logFilename, BASSEncode.BASS_ENCODE_PCM, Nothing, IntPtr.Zero)

                Case Encoder._LogAs.AAC

                    logFilename = AppHelpers.PrepareFilename(logFilename & ".m4a")

                    ' ffmpeg is told the input is little-endian 16-bit stereo at the log rate and
                    ' writes an ADTS stream. The bitrate gets a "k" suffix, so 128 becomes 128k,
                    ' and no mono option is passed on this path.
                    _encoderHandle = BassEnc.BASS_Encode_Start(_mixerChannelHandle, "ffmpeg-lite.exe -loglevel -8 -f s16le -ac 2 -ar " & logFrequency & " -i - -f adts -b:a " & logBitrate & "k  -c:a libfdk_aac -profile:a aac_he """ & logFilename & """", BASSEncode.BASS_ENCODE_NOHEAD Or BASSEncode.BASS_ENCODE_FP_16BIT, Nothing, IntPtr.Zero)

                Case Encoder._LogAs.OGG

                    logFilename = AppHelpers.PrepareFilename(logFilename & ".ogg")

                    ' The raw-input description uses the fixed 2 channels and 16 bits; a mono log
                    ' adds --downmix.
                    _encoderHandle = BassEnc.BASS_Encode_Start(_mixerChannelHandle, "oggenc2.exe -Q --raw --raw-rate=" & logFrequency & " --raw-chan=" & chanCnt & " --raw-bits=" & bits & " --resample " & logFrequency & IIf(logChans = 1, " --downmix", "") & " -b " & logBitrate & " - -o """ & logFilename & """", BASSEncode.BASS_ENCODE_NOHEAD Or BASSEncode.BASS_ENCODE_FP_16BIT, Nothing, IntPtr.Zero)

                Case Encoder._LogAs.OPUS

                    logFilename = AppHelpers.PrepareFilename(logFilename & ".opus")

                    ' The raw input is described as little-endian (endianness 0), and
                    ' --ignorelength lets opusenc read a stream of unknown length.
                    _encoderHandle = BassEnc.BASS_Encode_Start(_mixerChannelHandle, "opusenc.exe " & IIf(logChans = 1, " --downmix-mono", "") & "  --bitrate " & logBitrate & " --raw --raw-bits=" & bits & " --raw-rate=" & logFrequency & " --raw-chan=" & chanCnt & " --ignorelength --raw-endianness 0 - """ & logFilename & """", BASSEncode.BASS_ENCODE_NOHEAD Or BASSEncode.BASS_ENCODE_FP_16BIT, Nothing, IntPtr.Zero)

            End Select

        Else

            _logStartTime = "00:00:00"

            ' Setting the handles to Nothing makes the guards at the top of the next call skip
            ' freeing them again.
            If _mixerChannelHandle <> Nothing Then
                BassMix.BASS_Mixer_ChannelRemove(_mixerChannelHandle)
                Bass.BASS_StreamFree(_mixerChannelHandle)
                _mixerChannelHandle = Nothing
            End If

            If _mainStreamHandle <> Nothing Then
                Bass.BASS_StreamFree(_mainStreamHandle)
                _mainStreamHandle = Nothing
            End If

        End If

' This label is also reached on normal exit; LogError writes only when an error is set.
ErrorHandler:
        AppHelpers.LogError(String.Concat(Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, " (", Reflection.MethodBase.GetCurrentMethod().Name, ")"), False, "", False)
    End Sub

    ''' <summary>
    ''' The EmailSilence setting is checked here as well, so the method sends nothing when that
    ''' option is off, whoever calls it.
    ''' </summary>
    Private Sub SendSilenceEmail()

        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo ErrorHandler
        End If

        If CBool(AppHelpers.ReadSetting("Settings", "EmailSilence", False)) Then

            Dim emails As New EmailClass With {
                .EmailSubject = AppHelpers.ReadSetting("Settings", "EmailSubjectSilence", "Silence Detected")
            }
            emails.EmailType(EmailClass.EmailMessageType.SilenceDetected, "")
            emails.SendEmail()

        End If

ErrorHandler:
        AppHelpers.LogError(String.Concat(Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, " (", Reflection.MethodBase.GetCurrentMethod().Name, ")"), False, "", False)
    End Sub

    ''' <summary>
    ''' This uses the same EmailSilence switch as the silence email, so both notices are enabled or
    ''' disabled together.
    ''' </summary>
    Private Sub SendAudioReturnedEmail()

        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo ErrorHandler
        End If

        If CBool(AppHelpers.ReadSetting("Settings", "EmailSilence", False)) Then

            Dim emails As New EmailClass With {
            .EmailSubject = AppHelpers.ReadSetting("Settings", "EmailSubjectAudioReturned", "Audio Detected")
            }
            emails.EmailType(EmailClass.EmailMessageType.AudioReturned, "")
            emails.SendEmail()

        End If

ErrorHandler:
        AppHelpers.LogError(String.Concat(Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, " (", Reflection.MethodBase.GetCurrentMethod().Name, ")"), False, "", False)
    End Sub

    ''' <summary>
    ''' Under Resume Next any failing step is skipped and the rest still runs, including the final
    ''' version save.
    ''' </summary>
    Sub ConvertSettings()

        On Error Resume Next

        If My.Computer.FileSystem.DirectoryExists("C:\LorreRio\LiveStream") Then
            ' The string on the right is converted to a number, so this is a numeric comparison.
            ' The default version is below the threshold, so a setup with no stored version
            ' migrates.
            If CLng(AppHelpers.ReadSetting("Settings", "Version", "41020220901")) < "41120220901" Then

                ' Copying with overwrite False raises an error when the destination file exists,
                ' and Resume Next then skips that file.
                For Each f As String In System.IO.Directory.EnumerateFiles("C:\LorreRio\LiveStream", "*.xml")
                    If My.Computer.FileSystem.FileExists(f) Then My.Computer.FileSystem.CopyFile(f, AppHelpers.ModuleSetting("Encoders") & "\" & IO.Path.GetFileName(f), False)
                Next

                For Each f As String In System.IO.Directory.EnumerateFiles("C:\LorreRio\LiveStream", "*.lic")
                    If My.Computer.FileSystem.FileExists(f) Then My.Computer.FileSystem.CopyFile(f, AppHelpers.ModuleSetting("License") & "\" & IO.Path.GetFileName(f), False)
                Next

                ' The list control only holds the parsed DSP entries and their check states while
                ' they are rebuilt; it is never shown.
                Using checkDSPForm As New CheckedListBoxControl

                    ' Records are separated by Chr(0) and fields by Chr(1). A numeric first field
                    ' is the enabled flag followed by name and file, and a fourth field is present
                    ' in the layout the save loop writes. A non-numeric first field is an older
                    ' name-and-file record, which is added as enabled.
                    Dim setList() As String = AppHelpers.ReadSetting("Settings", "DSPs", "").split(Chr(0))
                    For Each d As String In setList
                        If d.Trim <> "" Then
                            Dim dd() As String = d.Split(Chr(1))
                            ' At least two fields are required; shorter records are dropped.
                            If dd.Count - 1 > 0 Then
                                If IsNumeric(dd(0)) Then
                                    If dd.Count > 3 Then
                                        checkDSPForm.Items.Add(New DSPInfo(dd(3), dd(1), dd(2)), CBool(dd(0)))
                                    Else
                                        ' Three-field records have no stored group, so it is
                                        ' looked up from the file name and shown in parentheses
                                        ' before the name.
                                        Dim groupName As String = AppHelpers.GetDspGroup(dd(2))
                                        checkDSPForm.Items.Add(New DSPInfo(groupName, If(groupName <> "", "(" & groupName & ") ", "") & dd(1), dd(2)), CBool(dd(0)))
                                    End If
                                Else
                                    Dim groupName As String = AppHelpers.GetDspGroup(dd(1))
                                    checkDSPForm.Items.Add(New DSPInfo(groupName, If(groupName <> "", "(" & groupName & ") ", "") & dd(0), dd(1)), True)
                                End If
                            End If
                        End If
                    Next

                    Dim DSPList As String = ""
                    For ii As Integer = 0 To checkDSPForm.Items.Count - 1
                        Dim dsp As DSPInfo = DirectCast(checkDSPForm.Items(ii).Value, DSPInfo)
                        If dsp.Filename <> "" Then
                            ' Each record is written as check state, name, file and type. VB
                            ' concatenates the CheckState enum as its number (0 or 1), which the
                            ' IsNumeric and CBool reads above accept. The file path is lowercased
                            ' and the old DSP folder is replaced by the modules folder.
                            DSPList = DSPList & checkDSPForm.Items(ii).CheckState & Chr(1) & dsp.ToString & Chr(1) & dsp.Filename.ToLower.Replace("c:\lorrerio\livestream\dsp\", "c:\lorrerio\modules\") & Chr(1) & dsp.Type & Chr(0)
                        End If
                    Next
                    AppHelpers.SaveSetting("Settings", "DSPs", DSPList)

                End Using

                ' Deleting the old folder makes the DirectoryExists test fail on later starts, so
                ' the migration runs only once.
                My.Computer.FileSystem.DeleteDirectory("c:\lorrerio\livestream", FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
        End If

        ' The current version, with its dots removed, is saved on every call, even when nothing
        ' was migrated.
        AppHelpers.SaveSetting("Settings", "Version", AppHelpers.GetVersion().Replace(".", ""))

    End Sub

    ''' <summary>
    ''' Every state other than SilenceDetected is treated as audio returning.
    ''' </summary>
    Private Sub HandleSilenceChanged(ByRef e As Encoder._Silence) Handles MainEncoder.SilenceEvent

        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo ErrorHandler
        End If

        If CBool(AppHelpers.ReadSetting("Settings", "EmailSilence", 0)) Then

            If e = Encoder._Silence.SilenceDetected Then
                SendSilenceEmail()
            Else
                SendAudioReturnedEmail()
            End If

        End If

ErrorHandler:
        AppHelpers.LogError(String.Concat(Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, " (", Reflection.MethodBase.GetCurrentMethod().Name, ")"), False, "", False)
    End Sub

    ''' <summary>
    ''' Encoders are switched on only by setting their toggles; the running count is then taken from
    ''' those toggles.
    ''' </summary>
    Private Sub SetEncodersActive(Optional startupOnly As Boolean = False)

        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo ErrorHandler
        End If

        For Each es As ctlEncoder In pnlEncoders.Controls
            ' With startupOnly True only encoders marked StartAtStartup are switched on; with it
            ' False all are. Neither path switches any off.
            If startupOnly AndAlso es.Encoder.StartAtStartup Then
                es.tglActive.IsOn = True
            ElseIf Not startupOnly Then
                es.tglActive.IsOn = True
            End If
        Next
        MainEncoder.EncodersRunning = CheckActiveEncoders()
ErrorHandler:
        AppHelpers.LogError(String.Concat(Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, " (", Reflection.MethodBase.GetCurrentMethod().Name, ")"), False, "", False)
    End Sub

    ''' <summary>
    ''' CInt(True) is -1 in VB, so Math.Abs turns each switched-on toggle into 1; with 3 of 5
    ''' toggles on the result is 3, and an empty panel gives 0.
    ''' </summary>
    Private Function CheckActiveEncoders() As Integer
        If Not AppHelpers.IsDebugMode() Then
            On Error Resume Next
        End If
        CheckActiveEncoders = 0
        For Each es As ctlEncoder In pnlEncoders.Controls
            CheckActiveEncoders = CheckActiveEncoders + Math.Abs(CInt(es.tglActive.IsOn))
        Next
    End Function

    ''' <summary>
    ''' A new StreamWriter replaces any existing index.htm, so the page shows only the latest
    ''' failure text, such as "FAIL (reason) (time)". Nothing is written if the HTTPServer folder is
    ''' missing.
    ''' </summary>
    Private Sub WriteFailureStatus(reason As String)

        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo ErrorHandler
        End If

        Dim webFolder As String

        webFolder = AppHelpers.ModuleSetting("HTTPServer")

        If System.IO.Directory.Exists(webFolder) Then
            Dim indexFile As New System.IO.StreamWriter(webFolder & "\index.htm")
            indexFile.Write("FAIL (" & reason & ") (" & Now & ")")
            indexFile.Close()
            indexFile.Dispose()
        End If

ErrorHandler:
        AppHelpers.LogError(String.Concat(Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, " (", Reflection.MethodBase.GetCurrentMethod().Name, ")"), False, "", False)
    End Sub

    Private Sub MetaCapture()

        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo ErrorHandler
        End If

        ' The meta server runs only when MetaCaptureOption is 2 and MetaCapture is true.
        Dim useMetaCapture As Boolean = Val(AppHelpers.ReadSetting("Settings", "MetaCaptureOption", 0)) = 2 AndAlso CBool(AppHelpers.ReadSetting("Settings", "MetaCapture", 0))

        If useMetaCapture Then
            ' The server is restarted only when the configured port differs from the one it
            ' reports, so a matching port leaves it unchanged.
            If CInt(AppHelpers.ReadSetting("Settings", "MetaCapturePort", "8083")) <> SockMeta.ServerPort Then
                If SockMeta.IsActive Then
                    If Not SockMeta.Stop() Then
                        AppHelpers.ShowMessage("Couldn't stop local meta server." & vbNewLine & vbNewLine & "Error: " & SockMeta.LastErrorString, "Server Error")
                    End If
                End If
                If Not SockMeta.Start("0.0.0.0", CInt(AppHelpers.ReadSetting("Settings", "MetaCapturePort", "8083")), 1000) Then
                    AppHelpers.ShowMessage("Couldn't start local meta server." & vbNewLine & vbNewLine & "Error: " & SockMeta.LastErrorString, "Server Error")
                Else
                    AppHelpers.SetServerThrottle(SockMeta.ServerHandle, 1UI, 0UI)
                End If
            End If
        Else
            If SockMeta.IsActive Then
                If Not SockMeta.Stop() Then
                    AppHelpers.ShowMessage("Couldn't stop local meta server." & vbNewLine & vbNewLine & "Error: " & SockMeta.LastErrorString, "Server Error")
                Else
                    ' Reset runs only after a successful stop.
                    SockMeta.Reset()
                End If
            End If
        End If

        ' The control server runs whenever a control port is set; 0 turns it off.
        Dim useControlServer As Boolean = Val(AppHelpers.ReadSetting("Settings", "CtrlPort", "8050")) > 0

        If useControlServer Then
            ' Unlike the meta server, stop and start failures here are not shown to the user.
            If CInt(AppHelpers.ReadSetting("Settings", "CtrlPort", "8050")) <> SockServer.ServerPort Then
                If SockServer.IsActive Then
                    SockServer.Stop()
                End If
                If SockServer.Start("0.0.0.0", CInt(AppHelpers.ReadSetting("Settings", "CtrlPort", "8050")), 1000) Then
                    AppHelpers.SetServerThrottle(SockServer.ServerHandle, 1UI, 0UI)
                End If
            End If
        Else
            If SockServer.IsActive Then
                SockServer.Stop()
            End If
        End If

ErrorHandler:
        AppHelpers.LogError(String.Concat(Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, " (", Reflection.MethodBase.GetCurrentMethod().Name, ")"), False, "", False)
    End Sub
End Class
