' Commands behind the main form's buttons: editing settings, adding and deleting encoder rows,
' stopping every encoder, controlling the log recording timer and playing a monitor copy of the
' mixer output. Each encoder row is a ctlEncoder in pnlEncoders whose tglActive toggle starts or
' stops it, so changes to settings or encoders go through those toggles. Settings are read back
' through AppHelpers.ReadSetting and pushed onto MainEncoder. Audio handles live in shared form
' fields (_encoderHandle, _mixerChannelHandle, _mainStreamHandle, _outputMonitorStream); they are
' released and zeroed by StopLogging and StopOutputMonitor.
Imports System.Reflection
Imports DevExpress.XtraEditors
Imports Un4seen.Bass
Imports Un4seen.Bass.AddOn.Mix
Imports Un4seen.Bass.AddOn.Enc
Imports AppHost

Partial Public Class frmMainNew
    Inherits XtraForm

#Region "Fields"

#End Region

#Region "Functions"

    Private Sub ApplySettings()

        On Error GoTo PROC_ERR

        ' The split length is read before the dialog opens so it can be compared afterwards; a
        ' changed value restarts the log timer.
        Dim UseSplit As Integer = CInt(AppHelpers.ReadSetting("Settings", "LoggingSplit", 60))

        frmSettings.ShowDialog(Me)

        If frmSettings.Saved = True Then

            Dim RunningCount As Integer = 0

            For Each myEncoder As ctlEncoder In pnlEncoders.Controls
                ' CInt(True) is -1 in VB, so Abs turns each active toggle into 1; with three rows
                ' and two on, RunningCount is 2.
                RunningCount += Math.Abs(CInt(myEncoder.tglActive.IsOn))
            Next

            If RunningCount > 0 Then

                If frmSettings.AudioChanged AndAlso XtraMessageBox.Show("You have changed the audio settings so the active encoders must now be restarted.", "Audio Settings Changed", MessageBoxButtons.OK, MessageBoxIcon.Information) = DialogResult.OK Then

                    ' Each toggle's state is kept in its Tag and the toggle is switched off.
                    ' DoEvents lets the stop take effect before monitoring and DSP are reset, and
                    ' the loop below switches the same encoders back on.
                    For Each myEncoder As ctlEncoder In pnlEncoders.Controls
                        myEncoder.tglActive.Tag = myEncoder.tglActive.IsOn
                        myEncoder.tglActive.IsOn = False
                        myEncoder.tglActive.Refresh()
                        Application.DoEvents()
                    Next

                    StartEncoderMonitoring(False)

                    ' DSP is reloaded by a stop and a start when plugins are already loaded. A
                    ' plain start is used when the count is zero.
                    If frmSettings.DSPChanged Then
                        If frmSettings.chkStartWithDSP.Checked Then
                            If AppHelpers.DspPlugins.Count = 0 Then
                                AppHelpers.StartDsp()
                            Else
                                AppHelpers.StopDsp()
                                AppHelpers.StartDsp()
                            End If
                        Else
                            AppHelpers.StopDsp()
                        End If
                    End If

                    For Each myEncoder As ctlEncoder In pnlEncoders.Controls
                        Application.DoEvents()
                        myEncoder.tglActive.IsOn = CBool(myEncoder.tglActive.Tag)
                        myEncoder.tglActive.Refresh()
                    Next

                ElseIf frmSettings.DSPChanged Then

                    If frmSettings.chkStartWithDSP.Checked Then
                        If AppHelpers.DspPlugins.Count = 0 Then
                            AppHelpers.StartDsp()
                        Else
                            AppHelpers.StopDsp()
                            AppHelpers.StartDsp()
                        End If
                    Else
                        AppHelpers.StopDsp()
                    End If

                End If

            ElseIf frmSettings.AudioChanged Then

                ' With no encoder running, the audio change is applied by restarting monitoring,
                ' and DSP is reloaded whether or not its own setting changed.
                StartEncoderMonitoring(True)

                If frmSettings.chkStartWithDSP.Checked Then
                    If AppHelpers.DspPlugins.Count = 0 Then
                        AppHelpers.StartDsp()
                    Else
                        AppHelpers.StopDsp()
                        AppHelpers.StartDsp()
                    End If
                Else
                    AppHelpers.StopDsp()
                End If

            End If

            If frmSettings.chkLogging.Checked Then

                MainEncoder.LogPath = frmSettings.txtLogPath.Text
                MainEncoder.LogToFileType = CType(frmSettings.cboLogAs.SelectedIndex, Encoder._LogAs)
                MainEncoder.LogSchedule = CType(AppHelpers.ParseLogSchedule(frmSettings.WeekdayGrid1.HoursString(Nothing, False)), Boolean(,))
                ' Val reads the leading number of the combo text, so "128 kbps" gives 128. The
                ' channel count is the list index plus one, so index 1 means 2 channels.
                MainEncoder.LogBitrate = CInt(Val(frmSettings.cboBitrate.Text))
                MainEncoder.LogFrequency = CInt(Val(frmSettings.cboFrequency.Text))
                MainEncoder.LogBits = CInt(Val(frmSettings.cboBits.Text))
                MainEncoder.LogChannels = frmSettings.cboChannels.SelectedIndex + 1
                _logNoProcessing = frmSettings.chkLogNoProcessing.Checked

                If Not tmrLog.Enabled Then
                    StartLogSplitTimer()
                ElseIf _encoderHandle = 0 Or UseSplit <> CInt(AppHelpers.ReadSetting("Settings", "LoggingSplit", 60)) Then
                    StartLogSplitTimer()
                End If

            ElseIf tmrLog.Enabled Then

                StopLogging()

            End If

            ' The slider percentage is scaled to the 16-bit sample range: 10 gives 3276.7, which
            ' CInt rounds to 3277.
            MainEncoder.SilenceThreshold = CInt(frmSettings.barSilenceThreshold.Value / 100 * 32767)
            MainEncoder.SilenceLength = frmSettings.txtSilenceLength.Value
            MainEncoder.EmergencyFile = frmSettings.txtEmergencyFile.Text
            MainEncoder.OnSilenceEmergencyFile = frmSettings.chkOnSilenceUseEmergency.Checked
            MainEncoder.OnSilenceEmail = frmSettings.chkEmailSilence.Checked
            ' Silence detection is on when at least one silence action (emergency file or email)
            ' is chosen.
            MainEncoder.SilenceDetection = frmSettings.chkOnSilenceUseEmergency.Checked Or frmSettings.chkEmailSilence.Checked

            ' With the emergency file turned off, any emergency audio is faded out.
            If Not MainEncoder.OnSilenceEmergencyFile Then
                MainEncoder.FadeEmergencyFile()
            End If

            MetaCapture()

            If frmSettings.OutputMonitorSaved Then
                UpdateOutputMonitor()
            End If

        End If

        SetApplicationTitle()

' This label is reached by falling through as well as by error jumps, so LogError is called after
' each run.
PROC_ERR:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Private Sub AddEncoder()

        On Error GoTo PROC_ERR

        frmEncoder.NewEncoder()
        frmEncoder.ShowDialog(Me)

        If frmEncoder.Saved = True Then

            Dim myEncoder As New ctlEncoder

            myEncoder.Encoder = frmEncoder.MyEncoder
            ' The existing row count sets both the position and the colour of the new row.
            Dim RowCount As Integer = pnlEncoders.Controls.Count
            myEncoder.Left = 0
            myEncoder.Width = pnlEncoders.Width
            myEncoder.Height = 75
            ' Rows are 75 pixels high on a 76-pixel pitch. AutoScrollPosition.Y is zero or
            ' negative, so with three rows and the panel scrolled 100 pixels the top is 228 - 100
            ' = 128.
            myEncoder.Top = (RowCount * 76) + pnlEncoders.AutoScrollPosition.Y
            myEncoder.Description = frmEncoder.MyEncoder.Description
            myEncoder.Stats = ""
            ' Rows alternate shades, and the first row (count 0) gets #272727.
            myEncoder.BackColor = ColorTranslator.FromHtml(IIf(RowCount Mod 2 <> 0, "#222222", "#272727"))

            AddHandler myEncoder.ClickRow, AddressOf SelectEncoderRow

            AddHandler myEncoder.DoubleClickRow, AddressOf OnEncoderDoubleClick

            AddHandler myEncoder.Encoder_On, AddressOf OnEncoderStateChanged

            AddHandler myEncoder.Encoder_Off, AddressOf OnEncoderStateChanged

            pnlEncoders.Controls.Add(myEncoder)

            myEncoder.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

            pnlEncoders.ScrollControlIntoView(myEncoder)

        End If

        ' Encoders are saved even when the dialog was cancelled.
        SaveEncoders()

PROC_ERR:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Private Sub StartLogSplitTimer()

        _logSplitMinutes = CInt(AppHelpers.ReadSetting("Settings", "LoggingSplit", 60))
        ' With the flag set and a 25 ms interval, the first tick comes almost at once rather than
        ' after a full split period.
        _forceTimerTick = True

        Me.tmrLog.Interval = 25
        Me.tmrLog.Start()

    End Sub

    Private Sub StopLogging()

        ' The timer is stopped first so no tick fires while the handles are being released.
        Me.tmrLog.Stop()

        ' From here on each failing BASS call is skipped, so the remaining handles still get
        ' released.
        On Error Resume Next

        If _encoderHandle <> 0 Then
            ' Passing True lets BASS finish the queued data before the encoder stops.
            BassEnc.BASS_Encode_StopEx(_encoderHandle, True)
        End If

        If _mixerChannelHandle <> 0 Then
            ' The channel is removed from the mixer before its stream is freed.
            BassMix.BASS_Mixer_ChannelRemove(_mixerChannelHandle)
            Un4seen.Bass.Bass.BASS_StreamFree(_mixerChannelHandle)
            _mixerChannelHandle = 0
        End If

        If _mainStreamHandle <> 0 Then
            Un4seen.Bass.Bass.BASS_StreamFree(_mainStreamHandle)
            _mainStreamHandle = 0
        End If

    End Sub

    Private Sub DeleteEncoder()
        If _selectedEncoder Is Nothing Then Exit Sub
        ' Running encoders cannot be deleted; the user must switch them off first.
        If _selectedEncoder.tglActive.IsOn = True Then
            XtraMessageBox.Show("The selected encoder is running. You must stop it before deleting it.", "Encoder Running", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If _selectedEncoder IsNot Nothing Then
            If XtraMessageBox.Show("Are you sure you wish to delete the selected encoder?", "Delete Encoder?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                RemoveEncoderControl()
            End If
        End If
    End Sub

    Private Sub UpdateOutputMonitor()

        ' A missing or zero setting turns the monitor off.
        If Val(AppHelpers.ReadSetting("Settings", "OutputMonitorEnable", 0)) = 0 Then
            StopOutputMonitor()
        Else
            StartOutputMonitor()
        End If

    End Sub

    Private Sub StartOutputMonitor()

        ' Any earlier monitor stream is freed first, so at most one split stream exists.
        StopOutputMonitor()

        'Loop through the Bass output devices to find the output monitor device
        Dim OutputMonitorDevice As String = CStr(AppHelpers.ReadSetting("Settings", "OutputMonitor", ""))
        ' The loop starts at 1 because BASS device 0 is the no-sound device. The saved device name
        ' is compared with each device's ToString text.
        For i As Integer = 1 To Bass.BASS_GetDeviceCount - 1
            Dim info As BASS_DEVICEINFO = Bass.BASS_GetDeviceInfo(i)
            If info IsNot Nothing Then
                If info IsNot Nothing AndAlso OutputMonitorDevice = info.ToString Then
                    ' Initialising a device that is already initialised fails harmlessly.
                    ' SetDevice then selects it so the split stream plays on that device.
                    Bass.BASS_Init(i, 44100, BASSInit.BASS_DEVICE_DEFAULT, Me.Handle)
                    Bass.BASS_SetDevice(i)
                    ' A split stream of the mixer channel plays a copy of the mixer output on the
                    ' monitor device; its handle is kept in _outputMonitorStream.
                    _outputMonitorStream = BassMix.BASS_Split_StreamCreate(AppHelpers.MixerChannel, BASSFlag.BASS_DEFAULT, Nothing)
                    Bass.BASS_ChannelPlay(_outputMonitorStream, False)
                    ' Only the first matching device is used. Without a match,
                    ' _outputMonitorStream stays 0.
                    Exit For
                End If
            End If
        Next

    End Sub

    Private Sub StopOutputMonitor()

        ' A zero handle means no monitor is playing, so there is nothing to release.
        If _outputMonitorStream <> 0 Then
            Bass.BASS_ChannelStop(_outputMonitorStream)
            Bass.BASS_StreamFree(_outputMonitorStream)
            _outputMonitorStream = 0
        End If

    End Sub

    Private Sub StopAllEncoders()

        On Error GoTo PROC_ERR

        If XtraMessageBox.Show("Are you sure you wish to stop all the running encoders?", "Stop all Encoders", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

            For Each myEncoder As ctlEncoder In pnlEncoders.Controls
                ' Turning off each toggle stops its encoder. The shared running flag is cleared
                ' after the loop.
                myEncoder.tglActive.IsOn = False
            Next

            MainEncoder.EncodersRunning = False

        End If

PROC_ERR:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

#End Region

End Class
