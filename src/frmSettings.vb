Imports AppHost
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json

''' <summary>
''' The program's Settings dialog: one plain editor for each setting, loaded from and saved to the
''' settings store. ApplySettings reads its controls and its flags after it closes.
''' </summary>
Public Class frmSettings
    Inherits XtraForm

    ''' <summary>True once Save was pressed.</summary>
    Public Saved As Boolean
    ''' <summary>True when a saved audio device setting differs from what was loaded.</summary>
    Public AudioChanged As Boolean
    ''' <summary>
    ''' Set on Save when the stored DSP list or UseDSP flag, read back after writing, differ from
    ''' what the store held before the save. The comparison uses stored values, not control
    ''' contents.
    ''' </summary>
    Public DSPChanged As Boolean
    ''' <summary>
    ''' Becomes true when any Output Monitor dialog opened from this form returns OK, and stays true
    ''' until the next Load resets it.
    ''' </summary>
    Public OutputMonitorSaved As Boolean

    ''' <summary>
    ''' Editors declared as fields are the ones this class names directly, for events or special
    ''' cases in Load and Save. The rest are created inline in the constructor and reached only
    ''' through _keys.
    ''' </summary>
    Friend WithEvents chkStartWithDSP As New CheckEdit
    Friend WithEvents chkLogging As New CheckEdit
    Friend WithEvents txtLogPath As New ButtonEdit
    Friend WithEvents cboLogAs As New ComboBoxEdit
    Friend WithEvents cboBitrate As New ComboBoxEdit
    Friend WithEvents cboFrequency As New ComboBoxEdit
    Friend WithEvents cboBits As New ComboBoxEdit
    Friend WithEvents cboChannels As New ComboBoxEdit
    Friend WithEvents chkLogNoProcessing As New CheckEdit
    Friend WithEvents barSilenceThreshold As New TrackBarControl
    Friend WithEvents txtSilenceLength As New SpinEdit
    Friend WithEvents txtEmergencyFile As New ButtonEdit
    Friend WithEvents chkOnSilenceUseEmergency As New CheckEdit
    Friend WithEvents chkEmailSilence As New CheckEdit
    ''' <summary>
    ''' Load and Save both convert the grid through a 168-character hours string, one character per
    ''' hour of the week, rather than through its Text.
    ''' </summary>
    Friend WithEvents WeekdayGrid1 As New WeekdayGrid
    Friend WithEvents cboDeviceType As New ComboBoxEdit
    Friend WithEvents cboCapture As New ComboBoxEdit
    Friend WithEvents cboDevice As New ComboBoxEdit
    ''' <summary>
    ''' Registered with no key, so the generic loops skip it. Load and Save handle it separately,
    ''' encrypting it on save.
    ''' </summary>
    Friend WithEvents txtEmailPassword As New TextEdit
    ''' <summary>
    ''' Registered with no key. It shows one DSP file path per line, converted to and from the
    ''' stored DSPs record string.
    ''' </summary>
    Friend WithEvents txtDSPs As New TextEdit
    Friend WithEvents cmdSave As New SimpleButton With {.Text = "&Save"}
    Friend WithEvents cmdCancel As New SimpleButton With {.Text = "&Cancel"}
    Friend WithEvents cmdEmergencyDate As New SimpleButton With {.Text = "Date Add..."}
    Friend WithEvents cmdOutputMonitor As New SimpleButton With {.Text = "Output Monitor..."}

    ''' <summary>
    ''' Each AddPage call appends one tab, so tabs appear in the order the constructor creates them.
    ''' </summary>
    Private ReadOnly _tabs As New DevExpress.XtraTab.XtraTabControl With {.Dock = DockStyle.Fill}
    ''' <summary>Each editor and the "Settings" (or "License") key it edits.</summary>
    Private ReadOnly _keys As New Dictionary(Of Control, String())
    ''' <summary>
    ''' Snapshot of AudioSettings taken at the end of Load. Save compares against it to set
    ''' AudioChanged.
    ''' </summary>
    Private _audioLoaded As String

    Public Sub New()
        Text = "Settings"
        ClientSize = New Size(560, 470)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ' StoresIndex decides at Load and Save time from each list's first item, so lists are
        ' filled here, before any load. Lists beginning with words store an index; numeric lists
        ' like cboBitrate store their text.
        cboDeviceType.Properties.Items.AddRange({"DirectSound", "WASAPI", "ASIO"})
        cboCapture.Properties.Items.AddRange({"Input device", "Output (loopback)"})
        cboLogAs.Properties.Items.AddRange({"MP3", "M4A", "Ogg", "Opus", "WAV"})
        cboBitrate.Properties.Items.AddRange({"32", "48", "64", "96", "128", "160", "192", "256", "320"})
        cboFrequency.Properties.Items.AddRange({"22050", "32000", "44100", "48000"})
        cboBits.Properties.Items.AddRange({"16", "24", "32"})
        cboChannels.Properties.Items.AddRange({"Mono", "Stereo"})
        barSilenceThreshold.Properties.Maximum = 100
        txtSilenceLength.Properties.MinValue = 1
        txtSilenceLength.Properties.MaxValue = 3600
        txtEmailPassword.Properties.UseSystemPasswordChar = True
        txtDSPs.Multiline = True
        txtDSPs.Height = 60
        WeekdayGrid1.Size = New Size(500, 200)

        ' Every AddRow with a key adds an entry to _keys. That order is the order in which Load
        ' reads settings and Save writes them.
        Dim page As Control = AddPage("Audio")
        AddRow(page, "Device type", cboDeviceType, "DeviceType")
        AddRow(page, "Capture from", cboCapture, "Capture")
        AddRow(page, "Device", cboDevice, "DeviceName")
        ' These spin edits have no field. AudioSettings finds them through their keys, which start
        ' with "ASIOChannel". The Silence page's "PlayASIOChannel" keys do not match that prefix.
        AddRow(page, "ASIO left channel", New SpinEdit, "ASIOChannel1")
        AddRow(page, "ASIO right channel", New SpinEdit, "ASIOChannel2")
        ' A Nothing key shows the editor but keeps it out of _keys, so its value is handled
        ' outside the generic loops.
        AddRow(page, "Winamp DSP plug-ins (one file a line)", txtDSPs, Nothing)
        AddRow(page, "", chkStartWithDSP, "UseDSP", "Start with the DSP plug-ins")
        AddRow(page, "", cmdOutputMonitor, Nothing)

        page = AddPage("Logging")
        AddRow(page, "", chkLogging, "LogWhenCasting", "Log the audio to files")
        AddRow(page, "Log folder", txtLogPath, "LogPath")
        AddRow(page, "File type", cboLogAs, "LogToFileType")
        AddRow(page, "Bitrate (kbps)", cboBitrate, "LogBitrate")
        AddRow(page, "Sample rate", cboFrequency, "LogFrequency")
        AddRow(page, "Bits", cboBits, "LogBits")
        AddRow(page, "Channels", cboChannels, "LogChannels")
        AddRow(page, "", chkLogNoProcessing, "LogNoProcessing", "Log without the DSP processing")
        AddRow(page, "New file every (minutes)", New SpinEdit With {.Maximum = 1440, .Minimum = 1}, "LoggingSplit")
        AddRow(page, "", New CheckEdit, "LogDaysDelete", "Delete log files older than")
        AddRow(page, "Days", New SpinEdit With {.Maximum = 3650, .Minimum = 1}, "LogDaysDeleteValue")

        page = AddPage("Schedule")
        AddRow(page, "", WeekdayGrid1, "LogSchedule")

        page = AddPage("Silence")
        AddRow(page, "Threshold (%)", barSilenceThreshold, "SilenceThreshold")
        AddRow(page, "Length (seconds)", txtSilenceLength, "SilenceLength")
        AddRow(page, "Emergency file", txtEmergencyFile, "EmergencyFile")
        AddRow(page, "", cmdEmergencyDate, Nothing)
        AddRow(page, "", chkOnSilenceUseEmergency, "OnSilenceEmergencyFile", "Play the emergency file on silence")
        AddRow(page, "", chkEmailSilence, "EmailSilence", "E-mail on silence")
        AddRow(page, "", New CheckEdit, "PlayToDevice", "Also play the emergency file on a device")
        ' The String() argument fills the list. Its first item is not numeric, so the choice is
        ' stored as an index: choosing "WASAPI" stores 1.
        AddRow(page, "Device type", New ComboBoxEdit, "PlayDeviceType", {"BASS", "WASAPI", "ASIO"})
        AddRow(page, "Device number", New SpinEdit With {.Minimum = -1, .Maximum = 64}, "PlayDevice")
        AddRow(page, "ASIO left channel", New SpinEdit, "PlayASIOChannel1")
        AddRow(page, "ASIO right channel", New SpinEdit, "PlayASIOChannel2")

        page = AddPage("E-mail")
        AddRow(page, "Send through", New ComboBoxEdit, "EmailType", {"SMTP server", "SQL Server queue"})
        AddRow(page, "SMTP server", New TextEdit, "EmailServer")
        AddRow(page, "SMTP port", New SpinEdit With {.Maximum = 65535, .Minimum = 1}, "EmailSMTPPort")
        AddRow(page, "User name", New TextEdit, "EmailUsername")
        AddRow(page, "Password", txtEmailPassword, Nothing)
        AddRow(page, "", New CheckEdit, "EmailSSL", "Encrypted connection (SSL)")
        AddRow(page, "From name", New TextEdit, "EmailFrom")
        AddRow(page, "From address", New TextEdit, "EmailFromEmail")
        AddRow(page, "To", New TextEdit, "EmailTo")
        AddRow(page, "Also to", New TextEdit, "EmailTo2")
        AddRow(page, "Silence subject", New TextEdit, "EmailSubjectSilence")
        AddRow(page, "Audio subject", New TextEdit, "EmailSubjectAudioReturned")
        AddRow(page, "SQL Server", New TextEdit, "SQLServer")
        AddRow(page, "SQL database", New TextEdit, "SQLDatabase")

        page = AddPage("Meta")
        AddRow(page, "Titles from", New ComboBoxEdit, "MetaCaptureOption", {"None", "A file", "The meta capture server"})
        AddRow(page, "", New CheckEdit, "MetaCapture", "Run the meta capture server")
        AddRow(page, "Meta capture port", New SpinEdit With {.Maximum = 65535, .Minimum = 1}, "MetaCapturePort")
        AddRow(page, "Control port (0: off)", New SpinEdit With {.Maximum = 65535}, "CtrlPort")
        AddRow(page, "Separator", New TextEdit, "MetaCaptureSeparator")
        AddRow(page, "Order", New ComboBoxEdit, "MetaCapturePriority", {"Artist - Title", "Title - Artist"})
        AddRow(page, "Title file", New ButtonEdit, "MetaFile")
        AddRow(page, "", New CheckEdit, "MetaFirstLine", "First line only")
        AddRow(page, "", New CheckEdit, "MetaFileReverse", "Swap the parts")
        AddRow(page, "File separator", New TextEdit, "MetaFileSeperator")

        page = AddPage("Monitor")
        AddRow(page, "Monitor host", New TextEdit, "MonitorHost")
        AddRow(page, "Monitor port", New SpinEdit With {.Maximum = 65535, .Minimum = 1}, "MonitorPort")
        AddRow(page, "Station number", New SpinEdit With {.Maximum = 99}, "MultiStation")
        AddRow(page, "", New CheckEdit, "SendLevelsToMonitor", "Send the levels to the monitor")
        AddRow(page, "", New CheckEdit, "AutoLicense", "Licence from the monitor automatically")
        AddRow(page, "", New CheckEdit, "Minimise", "Minimise to the tray")
        ' The pipe form places the value in another section: "License|LMMode" becomes section
        ' "License", key "LMMode".
        AddRow(page, "", New CheckEdit, "License|LMMode", "Licence through LorreRio Monitor")
        AddRow(page, "Licence server", New TextEdit, "License|LicenseServer")
        AddRow(page, "Licence e-mail", New TextEdit, "License|License_Email")
        AddRow(page, "Licence code", New TextEdit, "License|License_Code")

        ' With right-to-left flow, cmdCancel, added first, sits at the right edge and Save sits to
        ' its left.
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        buttons.Controls.AddRange({cmdCancel, cmdSave})
        Controls.Add(_tabs)
        Controls.Add(buttons)
        ' Enter runs Save and Esc runs Cancel.
        AcceptButton = cmdSave
        CancelButton = cmdCancel
    End Sub

    ''' <summary>
    ''' Returns the two-column table inside the new tab, not the tab itself, so AddRow places labels
    ''' in a 170-pixel column and editors in the remaining width.
    ''' </summary>
    Private Function AddPage(caption As String) As Control
        Dim page As New DevExpress.XtraTab.XtraTabPage With {.Text = caption, .AutoScroll = True}
        Dim table As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2, .Padding = New Padding(8)}
        table.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 170))
        table.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        page.Controls.Add(table)
        _tabs.TabPages.Add(page)
        Return table
    End Function

    ''' <summary>Adds a labelled editor for key ("Section|Key" outside "Settings"); a String() fills a list, a String captions a check box.</summary>
    Private Sub AddRow(page As Control, caption As String, editor As Control, key As String, Optional extra As Object = Nothing)
        ' A String() extra is only valid for a ComboBoxEdit, because DirectCast throws for any
        ' other editor.
        If TypeOf extra Is String() Then DirectCast(editor, ComboBoxEdit).Properties.Items.AddRange(DirectCast(extra, String()))
        ' For a CheckEdit, a String extra sets Text, which becomes the box's caption.
        If TypeOf extra Is String Then editor.Text = CStr(extra)
        ' Check boxes and buttons size to their captions; every other editor gets a fixed width of
        ' 340.
        If TypeOf editor Is CheckEdit OrElse TypeOf editor Is SimpleButton Then editor.AutoSize = True Else editor.Width = 340
        ' A label is always added before the editor, even with an empty caption. This keeps each
        ' editor in the second column of the two-column table.
        page.Controls.Add(New Label With {.Text = caption, .AutoSize = True, .Anchor = AnchorStyles.Left})
        page.Controls.Add(editor)
        ' "License|LicenseServer" becomes {"License", "LicenseServer"}; a plain key becomes
        ' {"Settings", key}. The indexer overwrites, so one editor registered twice keeps only its
        ' last key.
        If key IsNot Nothing Then _keys(editor) = If(key.Contains("|"), key.Split("|"c), {"Settings", key})
    End Sub

    Private Function AudioSettings() As String
        ' Joins the device type index, the capture index, the device text and the ASIO channel
        ' spin texts with "|". For example, "2|0|name|1|2". Any change to one of these makes Save
        ' report AudioChanged.
        Return cboDeviceType.SelectedIndex & "|" & cboCapture.SelectedIndex & "|" & cboDevice.Text & "|" & String.Join("|", _keys.Where(Function(k) k.Value(1).StartsWith("ASIOChannel")).Select(Function(k) k.Key.Text))
    End Function

    ''' <summary>The devices of the chosen type, listed the way frmEncoder lists them.</summary>
    Private Sub ListDevices() Handles cboDeviceType.SelectedIndexChanged, cboCapture.SelectedIndexChanged
        ' The typed device name is kept across the refill and put back afterwards, so the chosen
        ' device survives a relisting by name.
        Dim name As String = cboDevice.Text
        Dim DeviceList As Encoder = frmMainNew.MainEncoder
        ' This reinitialises the main form's shared encoder. A missing device type index (-1) is
        ' clamped to 0. The second argument is true for "Input device" or for no capture choice at
        ' all (index -1 or 0).
        DeviceList.Init(Math.Max(0, cboDeviceType.SelectedIndex), cboCapture.SelectedIndex <= 0)
        cboDevice.Properties.Items.Clear()
        ' Each entry's Value, its display text, becomes one list item, replacing the previous
        ' items.
        For Each Device In DeviceList.Devices
            cboDevice.Properties.Items.Add(Device.Value)
        Next
        cboDevice.Text = name
    End Sub

    Private Sub frmSettings_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Resetting the flags on every Load keeps a reused form from reporting an earlier Save.
        Saved = False
        AudioChanged = False
        DSPChanged = False
        OutputMonitorSaved = False
        For Each entry In _keys
            ' The default is chosen by key name only, ignoring the section, so the same key in two
            ' sections gets the same default.
            Dim value As Object = AppHelpers.ReadSetting(entry.Value(0), entry.Value(1), DefaultOf(entry.Value(1)))
            Select Case True
                Case entry.Key Is WeekdayGrid1
                    ' The schedule is indexed by day, then hour. Hour i of the week maps to day i
                    ' \ 24 and hour i Mod 24, so i = 25 reads day 1, hour 1.
                    Dim schedule As Boolean(,) = AppHelpers.ParseLogSchedule(value)
                    WeekdayGrid1.HoursString(Nothing, False) = String.Concat(Enumerable.Range(0, 168).Select(Function(i) If(schedule(i \ 24, i Mod 24), "1", "0")))
                Case TypeOf entry.Key Is CheckEdit
                    ' An empty stored value loads as unchecked instead of reaching CBool, which
                    ' cannot convert an empty string.
                    DirectCast(entry.Key, CheckEdit).Checked = CStr(value) <> "" AndAlso CBool(value)
                Case TypeOf entry.Key Is SpinEdit
                    ' Val returns 0 for text that does not start with a number, so an empty or bad
                    ' setting loads as 0.
                    DirectCast(entry.Key, SpinEdit).Value = CDec(Val(value))
                Case TypeOf entry.Key Is TrackBarControl
                    DirectCast(entry.Key, TrackBarControl).Value = CInt(Val(value))
                Case entry.Key Is cboChannels
                    ' Channel counts are stored as 1 or 2 and map to index 0 (Mono) or 1 (Stereo).
                    ' The default 2 selects Stereo; a stored 0 leaves no selection.
                    cboChannels.SelectedIndex = CInt(Val(value)) - 1
                ' Case order matters here. cboChannels is tested first, because its word items
                ' would otherwise make StoresIndex load it as a plain index. Numeric lists fall to
                ' Case Else and load their text, such as "44100".
                Case StoresIndex(entry.Key)
                    DirectCast(entry.Key, ComboBoxEdit).SelectedIndex = CInt(Val(value))
                Case Else
                    entry.Key.Text = CStr(value)
            End Select
        Next
        ' The password goes through the same Decrypt/Encrypt string extensions with the same
        ' argument that Save uses.
        txtEmailPassword.Text = CStr(AppHelpers.ReadSetting("Settings", "EmailPassword", "")).Decrypt("Password")
        ' The DSP list is kept as records of enabled flag, name, file and type, Chr(1) between fields.
        txtDSPs.Text = String.Join(vbCrLf, CStr(AppHelpers.ReadSetting("Settings", "DSPs", "")).Split(Chr(0)).Select(Function(r) r.Split(Chr(1))).Where(Function(f) f.Length > 2).Select(Function(f) f(2)))
        ' Setting SelectedIndex above may already raise ListDevices through its handler. This call
        ' fills the list even when neither index changed.
        ListDevices()
        ' Taken after the device list is filled and the stored values are in place, so an
        ' unchanged dialog compares equal on Save.
        _audioLoaded = AudioSettings()
        _tabs.SelectedIndex = 0
    End Sub

    ''' <summary>A list of named choices (not numbers) stores the chosen index rather than its text.</summary>
    Private Shared Function StoresIndex(editor As Control) As Boolean
        Dim list As ComboBoxEdit = TryCast(editor, ComboBoxEdit)
        ' The first item decides: IsNumeric("32") is true, so the list stores text; "Mono" is not,
        ' so it stores an index. An empty list stores text.
        Return list IsNot Nothing AndAlso list.Properties.Items.Count > 0 AndAlso Not IsNumeric(list.Properties.Items(0))
    End Function

    ''' <summary>The defaults the program's readers use.</summary>
    Private Shared Function DefaultOf(key As String) As Object
        Select Case key
            Case "LogBitrate" : Return 128
            Case "LogFrequency" : Return 44100
            Case "LogBits" : Return 16
            Case "LogChannels" : Return 2
            Case "LoggingSplit" : Return 60
            Case "LogDaysDelete", "AutoLicense" : Return True
            Case "LogDaysDeleteValue" : Return 42
            ' The schedule default comes from the application's own settings rather than a
            ' literal.
            Case "LogSchedule" : Return My.Settings.LogSchedule
            Case "SilenceLength" : Return 5
            Case "PlayDevice" : Return -1
            Case "EmailSMTPPort" : Return 25
            Case "EmailFrom" : Return "LorreRio LiveStream"
            Case "EmailSubjectSilence" : Return "Silence Detected"
            Case "EmailSubjectAudioReturned" : Return "Audio Detected"
            Case "SQLServer" : Return "localhost\p1sqlexpress"
            Case "SQLDatabase" : Return "lorrerio_standard"
            Case "MetaCapturePort" : Return 8083
            Case "CtrlPort" : Return 8050
            Case "MetaCaptureSeparator", "MetaFileSeperator" : Return "-"
            Case "MonitorHost" : Return "localhost"
            Case "MonitorPort" : Return 1072
            Case "MultiStation" : Return 1
            Case "LicenseServer" : Return "localhost:1073"
            Case Else : Return ""
        End Select
    End Function

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' Captured before the loop below writes UseDSP and before DSPs is rewritten, so DSPChanged
        ' can compare before and after.
        Dim dspBefore As String = CStr(AppHelpers.ReadSetting("Settings", "DSPs", "")) & AppHelpers.ReadSetting("Settings", "UseDSP", 0).ToString()
        For Each entry In _keys
            Dim value As Object
            Select Case True
                Case entry.Key Is WeekdayGrid1
                    ' The grid string is parsed and then serialised to JSON, so the schedule is
                    ' always stored in that form, whatever form it was read in.
                    value = JsonConvert.SerializeObject(AppHelpers.ParseLogSchedule(WeekdayGrid1.HoursString(Nothing, False)))
                Case TypeOf entry.Key Is CheckEdit
                    value = DirectCast(entry.Key, CheckEdit).Checked
                Case TypeOf entry.Key Is SpinEdit
                    value = DirectCast(entry.Key, SpinEdit).Value
                Case TypeOf entry.Key Is TrackBarControl
                    value = DirectCast(entry.Key, TrackBarControl).Value
                Case entry.Key Is cboChannels
                    ' The reverse of Load's mapping: Mono saves 1, Stereo saves 2, and no
                    ' selection saves 0.
                    value = cboChannels.SelectedIndex + 1
                Case StoresIndex(entry.Key)
                    ' No selection (-1) saves 0, the first item.
                    value = Math.Max(0, DirectCast(entry.Key, ComboBoxEdit).SelectedIndex)
                Case Else
                    value = entry.Key.Text
            End Select
            ' Every keyed editor is written on each Save, whether or not it changed.
            AppHelpers.SaveSetting(entry.Value(0), entry.Value(1), value)
        Next
        ' The device is also stored by its list position, beside the DeviceName text saved in the
        ' loop.
        AppHelpers.SaveSetting("Settings", "Device", Math.Max(0, cboDevice.SelectedIndex))
        AppHelpers.SaveSetting("Settings", "EmailPassword", txtEmailPassword.Text.Encrypt("Password"))
        ' Each non-blank line becomes "1", the file name without extension, the trimmed path and
        ' its DSP group, separated by Chr(1) and ended by Chr(0). The enabled field is always "1",
        ' and the name is taken from the untrimmed line.
        AppHelpers.SaveSetting("Settings", "DSPs", String.Concat(txtDSPs.Lines.Where(Function(f) f.Trim() <> "").Select(Function(f) "1" & Chr(1) & IO.Path.GetFileNameWithoutExtension(f) & Chr(1) & f.Trim() & Chr(1) & AppHelpers.GetDspGroup(f) & Chr(0))))
        ' Compared with the snapshot from Load, so switching a value away and back again does not
        ' count as a change.
        AudioChanged = AudioSettings() <> _audioLoaded
        ' The & operator binds more tightly than <>, so the two concatenated strings are compared
        ' as wholes.
        DSPChanged = CStr(AppHelpers.ReadSetting("Settings", "DSPs", "")) & AppHelpers.ReadSetting("Settings", "UseDSP", 0).ToString() <> dspBefore
        Saved = True
        ' DialogResult is left unset; callers learn the outcome from Saved and the other flags.
        Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Cancel stores nothing and leaves Saved false, although OutputMonitorSaved may already be
        ' true from the Output Monitor dialog.
        Close()
    End Sub

    Private Sub cmdEmergencyDate_Click(sender As Object, e As EventArgs) Handles cmdEmergencyDate.Click
        Using dialog As New frmEmergencyFile
            ' The emergency dialog's result is not read here; the dialog is shown and then
            ' disposed.
            dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub cmdOutputMonitor_Click(sender As Object, e As EventArgs) Handles cmdOutputMonitor.Click
        Using dialog As New frmOutputMonitor
            dialog.ShowDialog(Me)
            ' OrElse keeps the flag true once any opening has returned OK, even if a later opening
            ' is cancelled.
            OutputMonitorSaved = OutputMonitorSaved OrElse dialog.OK
        End Using
    End Sub

    Private Sub BrowseFile(sender As Object, e As Controls.ButtonPressedEventArgs) Handles txtEmergencyFile.ButtonClick
        Using dialog As New OpenFileDialog
            ' The chosen file goes into whichever control raised the event. Only
            ' txtEmergencyFile's button is wired to this handler.
            If dialog.ShowDialog(Me) = DialogResult.OK Then CType(sender, Control).Text = dialog.FileName
        End Using
    End Sub

    Private Sub BrowseFolder(sender As Object, e As Controls.ButtonPressedEventArgs) Handles txtLogPath.ButtonClick
        Using dialog As New FolderBrowserDialog
            ' The chosen folder replaces the log path text, and Save then stores it under LogPath.
            If dialog.ShowDialog(Me) = DialogResult.OK Then CType(sender, Control).Text = dialog.SelectedPath
        End Using
    End Sub

End Class
