' Builds and manages the form's list of encoder rows. It reads them from a per-profile XML file
' into fixed-height controls inside pnlEncoders and wires each row's click, double-click, on and
' off events back to this form. _selectedEncoder is set by SelectEncoderRow and read by the edit
' and copy routines, which both work through the frmEncoder dialog. Form load configures BASS, the
' timers and the licence, then loads the encoders and starts monitoring. Timer ticks then refresh
' the status line and the level meters, and the meters also forward a peak level to a monitor
' server.
Imports AppHost
Imports AudioResources
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Un4seen.Bass
Imports Un4seen.Bass.AddOn.WaDsp

Partial Public Class frmMainNew
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Global Declarations"

#End Region

#Region "Routines to do with Encoders"

    ''' <summary>
    ''' Outside debug mode, a sender that is not a ctlEncoder makes the cast fail and jumps to L0.
    ''' Every row is deselected and restriped in panel order, so the alternating colours stay
    ''' correct after rows are appended.
    ''' </summary>
    Private Sub SelectEncoderRow(sender As Object, e As EventArgs)
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo L0
        End If

        Dim rowIndex As Integer = 0
        For Each c As ctlEncoder In pnlEncoders.Controls
            c.Selected = False
            ' Odd indices get #222222 and even ones #272727, so the third row (index 2) is
            ' #272727.
            c.BackColor = ColorTranslator.FromHtml(IIf(rowIndex Mod 2 <> 0, "#222222", "#272727"))
            rowIndex += 1
        Next
        _selectedEncoder = CType(sender, ctlEncoder)
        _selectedEncoder.Selected = True
L0:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Private Sub OnEncoderDoubleClick(sender As Object, e As EventArgs)
        EditSelectedEncoder()
    End Sub

    ''' <summary>
    ''' Serves both Encoder_On and Encoder_Off. The active count is pushed to MainEncoder. When it
    ''' falls to zero while the silence emergency file is playing, that file is faded out.
    ''' </summary>
    Private Sub OnEncoderStateChanged(sender As Object, e As EventArgs)
        Dim encodersOnAir As Integer = CheckActiveEncoders()
        MainEncoder.EncodersRunning = encodersOnAir
        If encodersOnAir = 0 AndAlso MainEncoder.OnSilenceEmergencyFile Then
            MainEncoder.FadeEmergencyFile()
        End If
    End Sub

    ''' <summary>
    ''' Works through the default frmEncoder instance, which EditEncoder preloads before the modal
    ''' dialog. The row's description is refreshed only when the dialog reports Saved. An encoder
    ''' that is on is restarted only when the dialog also reports Changed.
    ''' </summary>
    Private Sub EditSelectedEncoder()
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo L0
        End If

        If Not _selectedEncoder Is Nothing Then
            With frmEncoder
                .EditEncoder(_selectedEncoder.Encoder)
                .ShowDialog(Me)
                If .Saved Then
                    _selectedEncoder.Description = _selectedEncoder.Encoder.Description
                    If .Changed Then
                        If _selectedEncoder.tglActive.IsOn Then
                            AppHelpers.ShowMessage("You made important changes to this encoder so it will now be restarted.", "Encoder Changed")
                            If _selectedEncoder.tglActive.IsOn Then
                                _selectedEncoder.tglActive.Toggle()
                                ' Lets pending messages from the off toggle be processed before
                                ' the second toggle turns the encoder back on.
                                Application.DoEvents()
                                _selectedEncoder.tglActive.Toggle()
                            End If
                        End If
                    End If
                End If
            End With
        End If
L0:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' CopyEncoder preloads the dialog from the selected encoder. A saved copy becomes a new row
    ''' appended below the existing ones, using the same layout and handlers as LoadEncodersFromXml.
    ''' </summary>
    Private Sub CopySelectedEncoder()
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo L0
        End If

        If Not _selectedEncoder Is Nothing Then
            With frmEncoder
                .CopyEncoder(_selectedEncoder.Encoder)
                .ShowDialog(Me)
                If .Saved Then
                    Dim newRow As New ctlEncoder
                    newRow.Encoder = .MyEncoder
                    Dim slot As Integer = pnlEncoders.Controls.Count
                    newRow.Left = 0
                    newRow.Width = pnlEncoders.Width
                    newRow.Height = 75
                    ' Rows are 75 px tall on a 76 px pitch. AutoScrollPosition.Y is zero or
                    ' negative, so Top is in the panel's current scrolled coordinates. With four
                    ' rows and the panel scrolled 100 px, Top is 4*76-100 = 204.
                    newRow.Top = (slot * 76) + pnlEncoders.AutoScrollPosition.Y
                    newRow.Description = .MyEncoder.Description
                    newRow.Stats = ""
                    newRow.BackColor = ColorTranslator.FromHtml(IIf(slot Mod 2 <> 0, "#222222", "#272727"))

                    AddHandler newRow.ClickRow, AddressOf SelectEncoderRow
                    AddHandler newRow.DoubleClickRow, AddressOf OnEncoderDoubleClick
                    AddHandler newRow.Encoder_On, AddressOf OnEncoderStateChanged
                    AddHandler newRow.Encoder_Off, AddressOf OnEncoderStateChanged
                    pnlEncoders.Controls.Add(newRow)
                    newRow.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    pnlEncoders.ScrollControlIntoView(newRow)
                    ' Makes the copy the selection, so a following edit applies to it rather than
                    ' to the original.
                    SelectEncoderRow(newRow, Nothing)
                End If
                ' Runs whenever the dialog closes, whether or not the copy was saved.
                SaveEncoders()
            End With
        End If
L0:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' The file name gets the profile number and an underscore only above profile 1. Profile 3
    ''' reads "3_encoders.xml"; profile 1 reads plain "encoders.xml". A missing file leaves the
    ''' panel unchanged.
    ''' </summary>
    Private Sub LoadEncodersFromXml()
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo L0
        End If

        If File.Exists(AppHelpers.ModuleSetting("Encoders") & "\" &
                       If(AppHelpers.ProfileNumber > 1, AppHelpers.ProfileNumber & "_", "") &
                       "encoders.xml") Then
            Dim encoderSet As New DataSet
            encoderSet.ReadXml(AppHelpers.ModuleSetting("Encoders") & "\" &
                                 If(AppHelpers.ProfileNumber > 1, AppHelpers.ProfileNumber & "_", "") &
                                 "encoders.xml")

            ' The panel stays hidden while rows are added. L0 shows it again on the normal path,
            ' on an error, and when the file is absent.
            pnlEncoders.Hide()
            Dim slot As Integer = 0
            ' Only the first table is used. Sorting by Description puts the rows in alphabetical
            ' order, and slot follows that order, so the sort needs a Description column to exist.
            If encoderSet.Tables.Count > 0 Then
                Using encoderView As New DataView(encoderSet.Tables(0))
                    encoderView.Sort = "Description ASC"

                    For Each rowView As DataRowView In encoderView
                        Dim dataRow As DataRow = rowView.Row
                        Dim newRow As New ctlEncoder
                        newRow.Left = 0
                        newRow.Width = pnlEncoders.Width
                        newRow.Height = 75
                        newRow.Top = (slot * 76)

                        ' Every column is handed to SetEncoderSetting by name, so the columns in
                        ' the XML decide which encoder settings get filled.
                        For Each column As DataColumn In dataRow.Table.Columns
                            SetEncoderSetting(column.ColumnName, dataRow.Item(column), newRow.Encoder)
                        Next
                        newRow.Description = dataRow.Item("Description")
                        newRow.Stats = ""
                        newRow.BackColor = ColorTranslator.FromHtml(IIf(slot Mod 2 <> 0, "#222222", "#272727"))
                        newRow.Encoder.WinHandle = Me.Handle

                        AddHandler newRow.ClickRow, AddressOf SelectEncoderRow
                        AddHandler newRow.DoubleClickRow, AddressOf OnEncoderDoubleClick
                        AddHandler newRow.Encoder_On, AddressOf OnEncoderStateChanged
                        AddHandler newRow.Encoder_Off, AddressOf OnEncoderStateChanged

                        pnlEncoders.Controls.Add(newRow)
                        slot = slot + 1
                    Next
                End Using
                ' Anchoring is applied after all rows exist and already have the panel's width.
                ' Later panel resizes then stretch each row horizontally.
                For Each encoderRow As ctlEncoder In pnlEncoders.Controls
                    encoderRow.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                Next

            End If
        End If

L0:
        pnlEncoders.Show()
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' alterations to the form to do when the time changes since the startup
    ''' </summary>
    Public Sub SetupTimeChange()

        ' Each call adds one more subscription to the system time-change event.
        AddHandler Microsoft.Win32.SystemEvents.TimeChanged, AddressOf UpdateTimeChange

    End Sub


    ''' <summary>
    ''' routines when the time changes since the startup
    ''' </summary>
    Public Sub UpdateTimeChange()
        On Error Resume Next
        ' Drops cached culture and time zone data, so later date and time formatting reflects the
        ' new system settings.
        CultureInfo.CurrentCulture.ClearCachedData()

    End Sub

    ''' <summary>
    ''' Order matters here: BASS is registered and configured before the DSP add-on is initialised
    ''' and before any encoder is loaded. The licence is set up before encoders, and the
    ''' cast-service health timer is enabled last.
    ''' </summary>
    Private Sub OnFormLoad(sender As Object, e As EventArgs) Handles Me.Load
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo L0
        End If

        SetCulture()

        ConvertSettings()

        BassNet.Registration("registration@licence.example", "YOUR-BASS-REGISTRATION-KEY")
        ' The BASS playback buffer is given in milliseconds, so this sets 500 ms. Recording
        ' loopback is switched off.
        Bass.BASS_SetConfig(BASSConfig.BASS_CONFIG_BUFFER, 500)
        Bass.BASS_SetConfig(BASSConfig.BASS_CONFIG_REC_LOOPBACK, False)

        ' Kept in a field so the delegate stays referenced for as long as native BASS code may
        ' call it.
        _endSyncCallback = New SYNCPROC(AddressOf OnEmergencyFadeEnded)

        ' tmrMultistationHealth only gets its interval here and is not enabled.
        tmrMultistationHealth.Interval = 500
        WindowsMessaging.Initialize("GmFNsHIpGWsIVhGOhCRrJRhGLwGMtJ")

        Me.DoubleBuffered = True
        tmrLevels.Interval = 500
        tmrLevels.Enabled = True

        ' The status line refreshes every 25 ms; the meters and the error check run every 500 ms.
        tmrGeneral.Interval = 25
        tmrGeneral.Enabled = True
        tmrCheck.Interval = 500
        tmrCheck.Enabled = True
        tmrCastServiceHealth.Interval = 1000
        Thread.CurrentThread.Name = "MainGUI"

        SetupTimeChange()

        InitialiseLicence()

        ' Initialised with this form's handle before LoadEncodersFromXml creates any encoder. Each
        ' encoder is also given the same handle as its WinHandle.
        BassWaDsp.BASS_WADSP_Init(Me.Handle)

        LoadEncodersFromXml()

        MainEncoder.Description = "Main Encoder"

        StartEncoderMonitoring(False)

        MainEncoder.StartSampleTone()

        SetApplicationTitle()

        tmrCastServiceHealth.Enabled = True

        AppHelpers.WriteLog("Version: " & AppHelpers.GetVersion(), True, False)
' The label is also reached when no error occurs; LogError writes only when one is set. The tray
' check below it runs even if startup stopped partway.
L0:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
        If AppHelpers.StartMinimised Then
            WindowState = FormWindowState.Minimized
        End If

    End Sub

    ''' <summary>
    ''' Outside LM mode, the stored email and code are validated, and the outcome and server details
    ''' are logged. In LM mode a ProLicense is created instead. The title is refreshed in both cases
    ''' unless an error jumps to L0 first.
    ''' </summary>
    Private Sub InitialiseLicence()
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo L0
        End If

        If Not AppHelpers.IsLmMode() Then
            AppHelpers.g_License = New Licence
            AppHelpers.g_License.Product = Licence.Products.LiveStream
            If AppHelpers.g_License.Start(AppHelpers.ReadSetting("License", "License_Email", ""),
                                             AppHelpers.ReadSetting("License", "License_Code", ""),
                                             Licence.LicenseFunction.ValidateLicense, False) Then
                AppHelpers.g_Licensed = True
            Else
                AppHelpers.g_Licensed = False
            End If
            AppHelpers.WriteLog("License Result: " & AppHelpers.g_License.ErrorCode & " " &
                                   AppHelpers.g_License.ErrorDescription & " " &
                                   AppHelpers.g_License.LastSeverUsed &
                                   " Licensed = " & AppHelpers.g_Licensed, True, False)
        Else
            AppHelpers.g_ProLicense = New ProLicense
        End If
        SetApplicationTitle()
L0:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Draws the base gradient first, then an 8 px white fade at the top (alpha 25 down to 0), an 8
    ''' px black shade at the bottom (alpha 0 up to 100), and then 1 px edge lines. For a panel 60
    ''' px high, the bottom band covers y 52–59 and the lower line sits at y 59. The bottom brush's
    ''' rectangle starts at the band's top, so its gradient lines up with the filled area.
    ''' </summary>
    Private Sub PaintGradientBands(sender As Object, e As PaintEventArgs) Handles pnlControl.Paint
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo L0
        End If

        AppHelpers.PaintGradient(sender, e, ColorTranslator.FromHtml("#282828"), ColorTranslator.FromHtml("#242424"))

        Dim g As Graphics = e.Graphics
        Dim targetPixels As Single = 8
        Dim goalHeight As Integer = sender.height
        Dim goalWidth As Integer = sender.width
        'linear gradient border line top
        Using top As New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, targetPixels, targetPixels), Color.FromArgb(25, 255, 255, 255), Color.FromArgb(0, 255, 255, 255), 90)
            e.Graphics.FillRectangle(top, New Rectangle(0, 0, goalWidth, targetPixels))
        End Using
        'linear gradient border line bottom
        Using bottom As New Drawing2D.LinearGradientBrush(New Rectangle(0, goalHeight - targetPixels, goalWidth, targetPixels), Color.FromArgb(0, 0, 0, 0), Color.FromArgb(100, 0, 0, 0), 90)
            e.Graphics.FillRectangle(bottom, New Rectangle(0, goalHeight - targetPixels, goalWidth, targetPixels))
        End Using

        Using edge As New Pen(ColorTranslator.FromHtml("#404040"), 1)
            e.Graphics.DrawLine(edge, New Point(0, 0), New Point(goalWidth, 0))
            e.Graphics.DrawLine(edge, New Point(0, goalHeight - 1), New Point(goalWidth, goalHeight - 1))
        End Using
L0:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Private Sub PaintDividerLines(sender As Object, e As PaintEventArgs) Handles pnlFooter.Paint
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo L0
        End If

        AppHelpers.PaintGradient(sender, e, ColorTranslator.FromHtml("#171717"), ColorTranslator.FromHtml("#272727"))

        Using light As New Pen(ColorTranslator.FromHtml("#404040"), 1), dark As New Pen(ColorTranslator.FromHtml("#303030"), 1)
            e.Graphics.DrawLine(light, New Point(0, 0), New Point(sender.Width, 0))
            e.Graphics.DrawLine(dark, New Point(pctIcon.Left - 25, 6), New Point(pctIcon.Left - 25, sender.height - 6))
            e.Graphics.DrawLine(light, New Point(pctIcon.Left - 24, 6), New Point(pctIcon.Left - 24, sender.height - 6))
        End Using
L0:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Runs every 25 ms. The count covers every row in the panel, whether or not its encoder is on.
    ''' The demo notice takes priority over now-playing text.
    ''' </summary>
    Private Sub UpdateStatusDisplay(sender As Object, e As EventArgs) Handles tmrGeneral.Tick
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo L0
        End If

        AppHelpers.g_OnAirSlots = pnlEncoders.Controls.Count
        lblEncoderCount.Text = AppHelpers.g_OnAirSlots

        If Not AppHelpers.g_Licensed AndAlso AppHelpers.IsDemoPeriodOver() Then
            pctIcon.Image = ImageResources.AmberLED_Info
            lblInformation.Text =
                "You need a license to remove the demo message from the stream"
        ElseIf _currentMetadata <> "" Then
            pctIcon.Image = ImageResources.GreenLED_Music
            lblInformation.Text = "Now Playing: " & _currentMetadata?.Trim()
            ' Ampersands are doubled so the label shows them literally instead of treating them as
            ' mnemonic prefixes.
            lblInformation.Text = lblInformation.Text.Replace("&", "&&")
        Else
            pctIcon.Image = Nothing
            lblInformation.Text = ""
        End If
L0:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Private Sub UpdateLevelMeters(sender As Object, e As EventArgs) Handles tmrLevels.Tick
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo L0
        End If

        ' Static locals keep the displayed values between ticks.
        Static _leftDisplayLevel As Integer = 0
        Static _rightDisplayLevel As Integer = 0

        ' Raw levels on a 0–32768 scale map to 0–100. The bar jumps straight up to a higher level
        ' but falls by only 1 per 500 ms tick. With _leftLevel at 16384 the target is 50: a
        ' display of 40 jumps to 50, while a display of 60 drops to 59.
        If CInt((_leftLevel / 32768.0) * 100.0) > _leftDisplayLevel Then
            _leftDisplayLevel = CInt((_leftLevel / 32768.0) * 100.0)
        ElseIf _leftDisplayLevel > 0 Then
            _leftDisplayLevel -= 1
        Else
            _leftDisplayLevel = 0
        End If

        If CInt((_rightLevel / 32768.0) * 100.0) > _rightDisplayLevel Then
            _rightDisplayLevel = CInt((_rightLevel / 32768.0) * 100.0)
        ElseIf _rightDisplayLevel > 0 Then
            _rightDisplayLevel -= 1
        Else
            _rightDisplayLevel = 0
        End If
        barLeft.Value = _leftDisplayLevel
        barRight.Value = _rightDisplayLevel
        ' The louder channel is sent, scaled the same way, so 32768 becomes 100.
        SendLevelsToMonitor(CByte((Math.Max(_rightLevel, _leftLevel) / 32768.0) * 100.0))
L0:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ''' <summary>
    ''' Settings are read on every call, which is every level tick. The machine name is the
    ''' SQLServer setting cut at the first backslash, so "localhost\p1sqlexpress" gives "localhost";
    ''' a value with no backslash is used whole. When sending is disabled or suspended, StopServer
    ''' is called on every tick.
    ''' </summary>
    Public Sub SendLevelsToMonitor(L As Byte)
        If CBool(AppHelpers.ReadSetting("Settings", "SendLevelsToMonitor", False)) And Not AppHelpers.g_LevelsSuspended Then
            Dim sqlServer As String = CStr(AppHelpers.ReadSetting("Settings", "SQLServer", "localhost\p1sqlexpress"))
            Dim slashIndex As Integer = sqlServer.IndexOf("\")
            AppHelpers.g_LevelMonitor.MonitorMachine = If(slashIndex >= 0, sqlServer.Substring(0, slashIndex), sqlServer)
            AppHelpers.g_LevelMonitor.Multistation = CInt(AppHelpers.ReadSetting("Settings", "MultiStation", 1))
            AppHelpers.g_LevelMonitor.StartServer()
            AppHelpers.g_LevelMonitor.Send(CStr(L))
        Else
            AppHelpers.g_LevelMonitor.StopServer()
        End If
    End Sub

    Private Sub HandleUnusedEvent(sender As Object, e As EventArgs)


    End Sub

    ''' <summary>
    ''' Minimising the window raises Resize. With the Minimise setting on, the form is hidden and
    ''' the tray icon shown instead. Form load's StartMinimised handling also ends up here.
    ''' </summary>
    Private Sub MinimiseToTray(sender As Object, e As EventArgs) Handles Me.Resize
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo L0
        End If

        If CBool(AppHelpers.ReadSetting("Settings", "Minimise", 0)) AndAlso Me.WindowState = FormWindowState.Minimized Then
            Me.Visible = False
            NotifyIcon1.Visible = True
        End If
L0:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub


#End Region


End Class
