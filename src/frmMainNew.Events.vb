Imports AppHost
Imports System.IO
Imports System.Reflection
Imports SocketTools

Partial Public Class frmMainNew
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub SetApplicationTitle()
        'setup Main form title
        On Error GoTo Handler

        Dim tmpText As String = ""

        ' Builds "LiveStream v<version> [<licence>]" and then adds the optional profile parts. For
        ' example, with profile "studio", UseProfile True and ProfileNumber 2, the result ends
        ' "[STUDIO] [MS:2]". The licence part is "Licensed - IDE" in debug mode, the expiry text
        ' in LM mode, and LicenseText otherwise.
        tmpText = "LiveStream" & " " & "v" & GetVersion() & " " & "[" & If(IsDebugMode(), "Licensed - IDE", If(IsLmMode(), g_ProLicense.ExpiryDateText, g_License.LicenseText)) & "]" & If(ProfileName.ToUpper.Length > 0, " [" & ProfileName.ToUpper & "]", "") & If(UseProfile, " [MS:" & ProfileNumber & "]", "")
        Me.Text = tmpText
' The label is also reached on normal completion, so LogError runs after every call. An error in
' the concatenation jumps here and leaves the old title in place.
Handler:
        LogError(MethodBase.GetCurrentMethod.DeclaringType.Name & " (" & MethodBase.GetCurrentMethod.Name & ")", , , False)
    End Sub

    ''' <summary>
    ''' Runs on every tmrMaintenance tick. It recomputes g_Licensed, runs the four-hourly
    ''' maintenance only while licensed, and then refreshes the window title, so the title follows
    ''' licence changes without a restart.
    ''' </summary>
    Private Sub HandleFormLoad(sender As Object, e As EventArgs) Handles tmrMaintenance.Tick

        On Error GoTo Handler

        If IsLmMode() = False Then
            If IsDebugMode() = True Then
                g_Licensed = True
            Else
                g_Licensed = g_License.HasALicense
            End If
        Else
            If IsDebugMode() = True Then
                g_Licensed = True
            Else
                g_Licensed = g_ProLicense._HasALicense
            End If
            ' In LM mode, profile 1 and below pass on the licence alone. A higher profile number,
            ' for example 3, also needs CStr(3) = "3" to be matched by MultiStationLimit.Contains,
            ' or g_Licensed is cleared.
            If ProfileNumber > 1 Then
                If g_ProLicense.MultiStationLimit.Contains(CStr(ProfileNumber)) = False Then
                    g_Licensed = False
                End If
            End If
        End If
        If g_Licensed = True Then

            'maintenance jobs
            For StartMaintenanceAt As Integer = 0 To 23 Step 4

                ' The loop covers hours 0, 4, 8, 12, 16 and 20, so maintenance fires in minute 1
                ' of those hours, for example at 04:01. Each tick that lands inside that minute
                ' starts it.
                If Now.Hour = StartMaintenanceAt And Now.Minute = 1 Then

                    'restart internet server + clean database files and backup and run some tests

                    Dim MS As New Maintenance
                    MS.StartMaintenance()

                    ' The internet server is closed only after StartMaintenance has returned.
                    CloseInternetServerRoutine()

                End If

            Next

        End If

        'update main form title
        SetApplicationTitle()

Handler:
        LogError(MethodBase.GetCurrentMethod.DeclaringType.Name & " (" & MethodBase.GetCurrentMethod.Name & ")", , , False)

    End Sub

    ''' <summary>
    ''' Serves one read on the meta socket. A trimmed buffer of one character or less is ignored and
    ''' gets no reply. Anything longer is parsed as ARTIST/TITLE pairs and answered with "Ok" or
    ''' "Fail (...)".
    ''' </summary>
    Private Sub OnMetaCommandReceived(sender As Object, e As InternetServer.ReadEventArgs) Handles SockMeta.OnRead
        'meta data retrieval

        Dim varBuffer As String = ""
        SockMeta.Read(e.Handle, varBuffer)
        varBuffer = varBuffer.Trim

        Try

            If varBuffer <> "" Then
                If varBuffer.Length > 1 Then

                    WriteLog("Incoming Command: " & varBuffer, True, True)

                    Dim artist As String = ""
                    Dim title As String = ""

                    'ARTIST={0}&TITLE={1}
                    Dim arrBatchCommands() As String = varBuffer.Split("&"c)
                    ' Each "&" piece is split on "=", and only the first two fields are used.
                    ' Pieces without "=" and unknown keys are skipped, and a repeated key keeps
                    ' its last value. For example, "ARTIST=A%20B&TITLE=Song" gives artist "A B"
                    ' and title "Song".
                    For Each Param In arrBatchCommands

                        Dim arrBatchCommand() As String = Param.Split("="c)
                        If arrBatchCommand.Count > 1 Then
                            Select Case arrBatchCommand(0).ToUpper.Trim
                                Case "ARTIST"
                                    artist = arrBatchCommand(1).Trim
                                    artist = Uri.UnescapeDataString(artist)
                                Case "TITLE"
                                    title = arrBatchCommand(1).Trim
                                    title = Uri.UnescapeDataString(title)
                            End Select
                        End If

                    Next

                    Dim metaText As String = ""
                    ' An empty separator setting falls back to "-". The separator is then padded
                    ' with spaces, so "-" becomes " - ".
                    Dim SplitChar As String = ReadSetting("Settings", "MetaCaptureSeparator", "-").ToString.Trim
                    If SplitChar = "" Then SplitChar = "-"
                    SplitChar = " " & SplitChar & " "
                    ' Priority 0 puts the artist first and any other value puts the title first.
                    ' The separator appears only when both parts are present: artist "A" with
                    ' title "T" gives "A - T" (or "T - A"), and title only gives "T".
                    If Val(ReadSetting("Settings", "MetaCapturePriority", 0)) = 0 Then
                        metaText = artist & If(title <> "", IIf(artist <> "", SplitChar, "") & title, "")
                    Else
                        metaText = title & If(artist <> "", IIf(title <> "", SplitChar, "") & artist, "")
                    End If

                    ' The display update is queued onto the UI thread through BeginInvoke. The
                    ' field is also set at once on the next line, so readers see the new text
                    ' before the queued update runs.
                    Me.BeginInvoke(Sub()
                                       Me._currentMetadata = metaText
                                       UpdateMetaDisplay()
                                   End Sub)

                    _currentMetadata = metaText

                    'send ok to server
                    Dim response As String = "Ok" & vbCrLf
                    SockMeta.Write(e.Handle, response, response.Length)

                End If
            End If

        Catch ex As Exception
            ' Any exception while parsing or replying is answered on the same handle with
            ' Err.Description rather than being logged.
            Dim response As String = "Fail (" & Err.Description & ")" & vbCrLf
            SockMeta.WriteLine(e.Handle, response, response.Length)
        End Try

    End Sub

    ''' <summary>
    ''' Only copies the two levels into fields and touches no controls.
    ''' </summary>
    Private Sub UpdateLevels(ByRef leftLevel As Integer, ByRef rightLevel As Integer) Handles MainEncoder.RecordLevel
        On Error GoTo Handler
        _leftLevel = leftLevel
        _rightLevel = rightLevel
Handler:
        LogError(MethodBase.GetCurrentMethod.DeclaringType.Name & " (" & MethodBase.GetCurrentMethod.Name & ")", , , False)
    End Sub

    Private Sub LogMessage(ByRef txt As String) Handles MainEncoder.Message
        'just to centralize the single debug output
        WriteLog(txt, True, True)
    End Sub

    Private Sub RefreshMetaFile(sender As Object, e As EventArgs) Handles tmrMeta.Tick

        ' Static, so the last processed write time survives between ticks. The file is re-read
        ' only when its last write time differs from that value.
        Static _metaFileTimestamp As Date = "00:00:00"
        Dim metaFile As String = ReadSetting("Settings", "MetaFile", "")
        ' Option 1 is the file source. With any other option this tick does nothing.
        If Val(ReadSetting("Settings", "MetaCaptureOption", 0)) = 1 Then
            'file
            If File.Exists(metaFile) Then
                Dim fInf = File.GetLastWriteTime(metaFile)
                If fInf <> _metaFileTimestamp Then

                    Try

                        Dim MetaInfo As String = ""
                        If ReadSetting("Settings", "MetaFirstLine", 0) Then
                            Dim fileLines = File.ReadLines(metaFile, System.Text.Encoding.UTF8)
                            If fileLines.Count > 0 Then
                                MetaInfo = fileLines.ElementAtOrDefault(0)
                            End If
                        Else
                            Dim allLines As String() = File.ReadAllLines(metaFile, System.Text.Encoding.UTF8)
                            For z As Integer = 0 To allLines.Count - 1 Step 1
                                MetaInfo += allLines(z) & IIf(z < allLines.Count - 1, " - ", "")
                            Next
                        End If

                        If ReadSetting("Settings", "MetaFileReverse", False) Then
                            ' The separator string is converted to a single Char, its first
                            ' character, for the split. Only the first two parts are swapped, and
                            ' any further parts are dropped. For example, "Artist - Title" split
                            ' on "-" is rebuilt as " Title-Artist ".
                            Dim parts() As String = MetaInfo.Split(New Char() {ReadSetting("Settings", "MetaFileSeperator", "-").ToString.Trim})
                            If UBound(parts) > 0 Then MetaInfo = parts(1) & ReadSetting("Settings", "MetaFileSeperator", "-") & parts(0)
                        End If

                        _currentMetadata = MetaInfo
                        ' The timestamp is stored only after a successful read. A read that throws
                        ' is swallowed and retried on the next tick.
                        _metaFileTimestamp = fInf

                    Catch ex As Exception

                    End Try

                End If
            End If
        End If

    End Sub

    Private Sub frmMainNew_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Only a user-initiated close asks for confirmation. Other close reasons shut down without
        ' a prompt.
        If e.CloseReason = CloseReason.UserClosing Then
            'give them the option to not close
            If MsgBox("Are you sure you wish to close LiveStream?", vbQuestion + vbYesNo, "Close?") = vbNo Then
                e.Cancel = True
                Exit Sub
            Else
                CloseProgramRoutine()
            End If
        Else
            CloseProgramRoutine()
        End If

    End Sub

    ''' <summary>
    ''' Shutdown runs in a fixed order: the licence disconnects, both socket servers stop, the web
    ''' server is disposed, encoders are switched off, logging stops, encoders are saved, the audio
    ''' engine is disposed, other forms are closed, and finally the licence object is disposed. An
    ''' error jumps to Handler and skips every remaining step.
    ''' </summary>
    Public Sub CloseProgramRoutine()

        'the main form was closed so close all sub forms
        On Error GoTo Handler

        'license object
        If IsNothing(g_ProLicense) = False Then g_ProLicense.Disconnect()

        'close the internet servers
        SockServer.[Stop]()
        SockMeta.[Stop]()

        WebServerObject.Dispose()

        'switch off all encoders
        For Each cnt As ctlEncoder In pnlEncoders.Controls
            cnt.tglActive.IsOn = False
        Next

        StopLogging()

        'save settings
        SaveEncoders()

        'close bass
        MainEncoder.Dispose()

        'force close all
        For f As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            ' The loop walks backwards because each Close removes the form from OpenForms and
            ' shifts the later indexes. The main form is skipped by name so it is not closed from
            ' inside its own closing handler.
            Dim fm As Form = Application.OpenForms(f)
            If fm.Name <> "frmMainNew" Then
                fm.Close()
            End If
        Next

        'objects only (not forms)
        If IsNothing(g_ProLicense) = False Then g_ProLicense.Dispose()

Handler:
        LogError(MethodBase.GetCurrentMethod.DeclaringType.Name & " (" & MethodBase.GetCurrentMethod.Name & ")", , , False)

    End Sub

    Private Sub tmrStart_Tick(sender As Object, e As EventArgs) Handles tmrStart.Tick
        ' The timer is disabled first so the startup sequence runs only once.
        tmrStart.Enabled = False
        ' The socket servers start before the web server is created. SetEncodersActive(True) then
        ' switches on only the encoders marked StartAtStartup.
        MetaCapture()
        WebServerObject = New HTTPServer
        SetEncodersActive(True)
        UpdateOutputMonitor()
    End Sub

    Private Sub OnEmergencyFileStarted() Handles MainEncoder.EmergencyFileStarted
        PlayEmergencyFile()
        ' The level bars turn to pink shades while the emergency file plays. The right bar copies
        ' every colour from the left bar.
        Me.BeginInvoke(Sub()
                           barLeft.ColorLower = Color.LightPink
                           barLeft.ColorMiddle = Color.Pink
                           barLeft.ColorJustOver = Color.HotPink
                           barLeft.ColorPeak = Color.Red
                           barRight.ColorLower = barLeft.ColorLower
                           barRight.ColorMiddle = barLeft.ColorMiddle
                           barRight.ColorJustOver = barLeft.ColorJustOver
                           barRight.ColorPeak = barLeft.ColorPeak
                       End Sub)
    End Sub

    Private Sub OnEmergencyFileStopped() Handles MainEncoder.EmergencyFileStopped
        FadeEmergencyFile()
        ' Restores the normal green-to-red bar colours after the emergency file is faded out.
        Me.BeginInvoke(Sub()
                           barLeft.ColorLower = Color.Green
                           barLeft.ColorMiddle = Color.GreenYellow
                           barLeft.ColorJustOver = Color.Orange
                           barLeft.ColorPeak = Color.Red
                           barRight.ColorLower = barLeft.ColorLower
                           barRight.ColorMiddle = barLeft.ColorMiddle
                           barRight.ColorJustOver = barLeft.ColorJustOver
                           barRight.ColorPeak = barLeft.ColorPeak
                       End Sub)
    End Sub

    Private Sub HandleNoOp(sender As Object, e As EventArgs) Handles pnlControl.Click

    End Sub

    Private Sub OnResetRequested(sender As Object, e As EventArgs)
        [Module].ResetState()
    End Sub

    Private Sub OnSocketCommandReceived(sender As Object, e As InternetServer.ReadEventArgs) Handles SockServer.OnRead

        Try

            Dim isBuffer As String = ""
            SockServer.Read(e.Handle, isBuffer)

            If isBuffer.Trim <> "" Then

                WriteLog("Incoming Socket Command: " & isBuffer, True, True)

                ' The uppercased split is used only to match the command word and station codes.
                ' Both file-play branches take the file name from the original-case buffer, so
                ' path casing is kept.
                Dim sCommand() As String = isBuffer.Trim.ToUpper.Split(" "c)
                Select Case sCommand(0)

                    Case "SILENCEDETECTOR"

                        ' sCommand(1) is read without a length check, so a bare "SILENCEDETECTOR"
                        ' throws and is caught below. A value other than ON or OFF changes no
                        ' setting, but the settings are still reapplied.
                        If sCommand(1).Trim = "ON" Then
                            SaveSetting("Settings", "OnSilenceEmergencyFile", True)
                            SaveSetting("Settings", "EmailSilence", True)
                        End If
                        If sCommand(1).Trim = "OFF" Then
                            SaveSetting("Settings", "OnSilenceEmergencyFile", False)
                            SaveSetting("Settings", "EmailSilence", False)
                        End If

                        Me.BeginInvoke(Sub()
                                           ApplySilenceSettingsRemotely()
                                       End Sub)

                    Case "FILEPLAY"

                        If sCommand.Count > 1 Then
                            Dim sFileName As String = Space_Pop(isBuffer.Trim.Split(" "c), " ", 1, -1)
                            MainEncoder.PlayAnyFile(sFileName, False)
                        End If

                    Case "FILEPLAY_LOOP"

                        If sCommand.Count > 1 Then
                            Dim sFileName As String = Space_Pop(isBuffer.Trim.Split(" "c), " ", 1, -1)
                            MainEncoder.PlayAnyFile(sFileName, True)
                        End If

                    Case "FILEFADE"

                        MainEncoder.FadeAnyFile()

                    Case "FILESTOP"

                        MainEncoder.StopAnyFile()

                    Case "START"

                        ' START with no argument switches on every encoder. An argument with "*"
                        ' matches on the text before the first star, so "START KX*" starts
                        ' encoders whose description begins with "KX". Any other argument must
                        ' equal the whole uppercased description.
                        If UBound(sCommand) > 0 Then
                            If sCommand(1).Contains("*") Then
                                Dim StationCode As String = sCommand(1).Substring(0, sCommand(1).IndexOf("*"))
                                Me.BeginInvoke(Sub()
                                                   For Each enc As ctlEncoder In pnlEncoders.Controls
                                                       If enc.Encoder.Description.ToUpper.StartsWith(StationCode) Then enc.tglActive.IsOn = True
                                                   Next
                                               End Sub)
                            Else
                                Me.BeginInvoke(Sub()
                                                   For Each enc As ctlEncoder In pnlEncoders.Controls
                                                       If enc.Encoder.Description.ToUpper = sCommand(1) Then enc.tglActive.IsOn = True
                                                   Next
                                               End Sub)
                            End If
                        Else
                            Me.BeginInvoke(Sub()
                                               For Each enc As ctlEncoder In pnlEncoders.Controls

                                                   enc.tglActive.IsOn = True

                                               Next
                                           End Sub)
                        End If

                    Case "STOP"

                        ' STOP uses the same matching as START but switches the matched encoders
                        ' off.
                        If UBound(sCommand) > 0 Then
                            If sCommand(1).Contains("*") Then
                                Dim StationCode As String = sCommand(1).Substring(0, sCommand(1).IndexOf("*"))
                                Me.BeginInvoke(Sub()
                                                   For Each enc As ctlEncoder In pnlEncoders.Controls
                                                       If enc.Encoder.Description.ToUpper.StartsWith(StationCode) Then enc.tglActive.IsOn = False
                                                   Next
                                               End Sub)
                            Else
                                Me.BeginInvoke(Sub()
                                                   For Each enc As ctlEncoder In pnlEncoders.Controls
                                                       If enc.Encoder.Description.ToUpper = sCommand(1) Then enc.tglActive.IsOn = False
                                                   Next
                                               End Sub)
                            End If
                        Else
                            Me.BeginInvoke(Sub()
                                               For Each enc As ctlEncoder In pnlEncoders.Controls

                                                   enc.tglActive.IsOn = False

                                               Next
                                           End Sub)
                        End If

                End Select

            End If

        Catch ex As Exception
            LogError(MethodBase.GetCurrentMethod.DeclaringType.Name & " (" & MethodBase.GetCurrentMethod.Name & ")", , , False)
        End Try

    End Sub

    Private Sub OnMinuteTimerTick(sender As Object, e As EventArgs) Handles tmrLog.Tick
        ' Counts the minutes since midnight. For example, 14:30 gives 870.
        Dim minutesToday As Integer = DateDiff(DateInterval.Minute, CDate(Now.Date & " 00:00:00"), Now)
        ' And and AndAlso bind tighter than Or, so a forced tick restarts logging even when either
        ' mixer channel is 0. AndAlso skips the Mod when _logSplitMinutes is 0. With a split of
        ' 60, minute 900 (15:00) qualifies, and _lastTimerMinute stops a second restart within
        ' that same minute.
        If MixerChannel <> 0 And MixerChannelNoDsp <> 0 And (_logSplitMinutes > 0 AndAlso minutesToday Mod _logSplitMinutes = 0 And _lastTimerMinute <> minutesToday) Or _forceTimerTick Then
            _lastTimerMinute = minutesToday
            _forceTimerTick = False
            StartLogging(_mixerChannelHandle <> 0)
        End If

    End Sub

    Private Sub OnBufferTimerTick(sender As Object, e As EventArgs) Handles tmrBuffer.Tick

        On Error Resume Next
        ' Stopping the timer makes each start a single tick.
        tmrBuffer.Stop()

    End Sub

    Private Sub RestoreFromTray(sender As Object, e As EventArgs) Handles NotifyIcon1.DoubleClick
        Me.Visible = True
        Me.WindowState = FormWindowState.Normal
        frmTransparencyForm.Visible = False
        ' A negative X position means the window was off-screen, so it is moved to the origin and
        ' then centred.
        If Me.Location.X < 0 Then
            Me.Location = New Point(0, 0)
            Me.CenterToScreen()
        End If
    End Sub

    Private Sub pnlEncoders_Click(sender As Object, e As EventArgs) Handles pnlEncoders.Click

    End Sub

    Private Sub cmdCopy_Click(sender As Object, e As EventArgs) Handles cmdCopy.Click
        CopySelectedEncoder()
    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        AddEncoder()
    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        DeleteEncoder()
    End Sub

    Private Sub cmdEdit_Click(sender As Object, e As EventArgs) Handles cmdEdit.Click
        EditSelectedEncoder()
    End Sub

    Private Sub cmdStartAll_Click(sender As Object, e As EventArgs) Handles cmdStartAll.Click
        ' Passing False means startupOnly is off, so every encoder is switched on, not only the
        ' startup ones.
        SetEncodersActive(False)
    End Sub

    Private Sub cmdStopAll_Click(sender As Object, e As EventArgs) Handles cmdStopAll.Click
        StopAllEncoders()
    End Sub

    Private Sub cmdLog_Click(sender As Object, e As EventArgs) Handles cmdLog.Click
        ' My.Forms keeps one default frmLog instance, so a visible log window is focused rather
        ' than opened twice.
        If My.Forms.frmLog.Visible = True Then
            My.Forms.frmLog.Focus()
        Else
            My.Forms.frmLog.Show(Me)
        End If
    End Sub

    Private Sub cmdSettings_Click(sender As Object, e As EventArgs) Handles cmdSettings.Click
        ApplySettings()
    End Sub

    Private Sub HideAndDisposeTray(sender As Object, e As EventArgs) Handles Me.FormClosed
        ' Hides and disposes the transparency form once the main form has closed.
        frmTransparencyForm.Visible = False
        frmTransparencyForm.Dispose()
    End Sub

    Private Sub OnClientConnected(sender As Object, e As InternetServer.ConnectEventArgs) Handles SockMeta.OnConnect
        On Error Resume Next
        ' Each new meta connection gets the same throttle values (1, 0) that MetaCapture applies
        ' to the server handle.
        SetServerThrottle(e.Handle, 1, 0)
    End Sub

End Class
