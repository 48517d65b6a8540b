' Moves an encoder's settings between MyEncoder and the editor form's controls, in both
' directions. LoadSettings splits each stored stream URL into host, port and SID boxes and selects
' combo items by stored index. SaveSettings does the reverse and rebuilds each URL with a
' separator that depends on the server type. SaveAndApply runs SaveSettings before
' frmMainNew.SaveEncoders, so the persisted data holds the new values, then sets Saved. The
' remaining handlers fill path boxes from dialogs, reload ASIO channel lists when the device
' changes, and set the Changed flag on edits to the main stream fields.
Imports AppHost
Partial Public Class frmEncoder
    Inherits DevExpress.XtraEditors.XtraForm

    Public Enum _EditMode
        [New] = 0
        Edit = 1
    End Enum

    ''' <summary>
    ''' Pairs a display name with a device index, so a combo box can show the name while code reads
    ''' back the index.
    ''' </summary>
    Private Class DeviceItem
        Private m_Name As String
        Private _deviceIndex As Integer
        Public Sub New(ByVal sName As String, ByVal iID As Integer)
            m_Name = sName
            _deviceIndex = iID
        End Sub
        ''' <summary>
        ''' Combo boxes show items through ToString, so the list displays the name and not the
        ''' index.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return m_Name
        End Function
        Public Function GetDeviceIndex() As Integer
            Return _deviceIndex
        End Function
    End Class

    ''' <summary>
    ''' Index-based combos are set straight from stored numbers, so each combo's item order must
    ''' match the numbering the encoder stores.
    ''' </summary>
    Private Sub LoadSettings()

        Dim E As Encoder = MyEncoder

        ' The URL is split into host, port and SID; Val turns a missing or non-numeric port into
        ' 0.
        txtStreamURL.Text = AppHelpers.RemoveProtoAndPath(E.StreamURL)
        spnPort.Value = Val(AppHelpers.GetIPPort(E.StreamURL))
        txtSID.Text = AppHelpers.GetDIR(E.StreamURL, E.ServerType)
        txtUsername.Text = E.Username
        txtPassword.Text = E.Password
        txtTitle.Text = E.Name
        txtDescription.Text = E.Description
        txtGenre.Text = E.Genre
        chkIpCheck.Checked = E.CheckIpEnable
        txtWebURL.Text = E.WebURL
        barSilenceThreshold.Value = E.SilenceThreshold
        txtSilenceLength.Text = E.SilenceLength
        chkPublic.Checked = E.IsPublic
        chkStartWithDSP.Checked = E.UseDSP
        txtDSPFilename.Text = E.DSPFilename
        cboEncodeType.SelectedIndex = E.CastAs
        chkLogging.Checked = E.LogWhenCasting
        txtBillboardFile.Text = E.MetaFile
        txtLogPath.Text = E.LogPath
        cboLogAs.SelectedIndex = E.LogToFileType
        cboBitrate.Text = E.Bitrate
        cboFrequency.Text = E.Frequency
        txtEmergencyFile.Text = E.EmergencyFile
        chkOnSilenceUseEmergency.Checked = E.OnSilenceEmergencyFile
        cboCapture.SelectedIndex = E.InputDeviceIndex
        cboDeviceType.SelectedIndex = E.DeviceType
        ' Channels is stored as a count and the combo is zero-based, so 2 channels selects index
        ' 1; SaveSettings adds the 1 back.
        cboChannels.SelectedIndex = E.Channels - 1
        chkNoMeta.Checked = E.DontSendMeta
        cboServerType.SelectedIndex = E.ServerType
        chkStartup.Checked = E.StartAtStartup
        chkDelayMetaData.Checked = E.Delaymeta
        spnDelayMetaData.Value = E.DelayMetaMS
        rdoStats.SelectedIndex = E.StatsType
        cboStatServerType.SelectedIndex = E.StatsServerType
        txtStatServer.Text = AppHelpers.RemoveProtoAndPath(E.StatsStreamURL)
        spnStatPort.Value = Val(AppHelpers.GetIPPort(E.StatsStreamURL))
        txtStatSID.Text = AppHelpers.GetDIR(E.StatsStreamURL, E.StatsServerType)
        txtStatPassword.Text = E.StatsPassword

        ' A stats URL with no port reads as 0 through Val, so the box falls back to 8000.
        If spnStatPort.Value = 0 Then
            spnStatPort.Value = 8000
        End If

        ' Selects the listed device whose index matches the stored one. With no match the
        ' selection is left as it was, and if several items match, the last one wins.
        Dim index As Integer = 0
        For Each d As DeviceItem In cboDevices.Properties.Items
            If d.GetDeviceIndex = E.DeviceIndex Then
                cboDevices.SelectedIndex = index
            End If
            index += 1
        Next
        ' The stored ASIO channel is applied only if the list is long enough, which avoids an
        ' out-of-range index when the device reports fewer channels.
        If E.ASIOChannel1 < cboLeft.Properties.Items.Count Then
            cboLeft.SelectedIndex = E.ASIOChannel1
        End If
        If E.ASIOChannel2 < cboRight.Properties.Items.Count Then
            cboRight.SelectedIndex = E.ASIOChannel2
        End If
        ' The stored BypassDSP value is copied into chkUseDSP unchanged, and SaveSettings copies
        ' it back the same way.
        chkUseDSP.Checked = E.BypassDSP

        ' Clears only the local reference; MyEncoder itself keeps the object.
        E = Nothing
    End Sub

    ''' <summary>
    ''' Writes every control back into MyEncoder with no validation, reversing LoadSettings field by
    ''' field.
    ''' </summary>
    Private Sub SaveSettings()

        ' D is Nothing when no device is selected; that case is handled further down by saving
        ' index 0.
        Dim D As DeviceItem = cboDevices.SelectedItem

        Dim E As Encoder = MyEncoder

        Dim sChar As String = ""

        ' A blank SID, or ShoutCast 1, adds no separator, so the URL ends at the port, for example
        ' "host:8000".
        If txtSID.Text.Trim <> "" Then
            Select Case cboServerType.SelectedIndex
                Case Encoder._ServerType.ShoutCastV2
                    sChar = ","
                Case Encoder._ServerType.IceCast
                    sChar = "/"
            End Select
        End If

        ' The host loses any "/" or "," at either end and the SID loses them at the start. For
        ' example, host "host/", port 8000, IceCast and SID "/live" give "host:8000/live". At
        ' server index 0 the SID text is left out even when the box is filled.
        E.StreamURL = txtStreamURL.Text.Trim("/").Trim(",") & ":" & spnPort.Value & sChar & If(cboServerType.SelectedIndex > 0, txtSID.Text, "").TrimStart("/").TrimStart(",")
        E.Username = txtUsername.Text
        E.Password = txtPassword.Text
        E.Name = txtTitle.Text
        E.Description = txtDescription.Text
        E.Genre = txtGenre.Text
        E.CheckIpEnable = chkIpCheck.Checked
        E.WebURL = txtWebURL.Text
        E.SilenceThreshold = barSilenceThreshold.Value
        E.SilenceLength = txtSilenceLength.Text
        E.IsPublic = chkPublic.Checked
        E.UseDSP = chkStartWithDSP.Checked
        E.DSPFilename = txtDSPFilename.Text
        E.CastAs = cboEncodeType.SelectedIndex
        E.LogWhenCasting = chkLogging.Checked
        E.DeviceType = cboDeviceType.SelectedIndex
        ' Reverses the zero-based mapping done in LoadSettings, so index 1 becomes 2 channels.
        E.Channels = cboChannels.SelectedIndex + 1
        E.DontSendMeta = chkNoMeta.Checked
        E.ServerType = cboServerType.SelectedIndex
        E.StartAtStartup = chkStartup.Checked
        E.Delaymeta = chkDelayMetaData.Checked
        ' The spin editor's value is converted to Double before it is stored.
        E.DelayMetaMS = CDbl(spnDelayMetaData.Value)

        sChar = ""
        ' Unlike the main URL, this uses raw indices: stats server index 0 gets "," and index 1
        ' gets "/". Any other index, or a blank SID, adds no separator.
        If txtStatSID.Text.Trim <> "" Then
            Select Case cboStatServerType.SelectedIndex
                Case 0
                    sChar = ","
                Case 1
                    sChar = "/"
            End Select
        End If

        E.StatsType = rdoStats.SelectedIndex
        ' The stats SID is always appended, whatever the server type. For example, "stats/", port
        ' 8000, index 1 and SID "live" give "stats:8000/live".
        E.StatsStreamURL = txtStatServer.Text.Trim("/").Trim(",") & ":" & spnStatPort.Value & sChar & txtStatSID.Text.TrimStart("/").TrimStart(",")
        E.StatsPassword = txtStatPassword.Text
        E.StatsServerType = cboStatServerType.SelectedIndex


        ' With no device selected, index 0 is saved.
        If IsNothing(D) Then
            E.DeviceIndex = 0
        Else
            E.DeviceIndex = D.GetDeviceIndex
        End If


        E.MetaFile = txtBillboardFile.Text
        E.LogPath = txtLogPath.Text
        E.LogToFileType = cboLogAs.SelectedIndex
        ' Val reads only the leading number, so "128 kbps" stores 128 and non-numeric text stores
        ' 0.
        E.Bitrate = Val(cboBitrate.Text)
        E.Frequency = Val(cboFrequency.Text)

        ' -1 means no selection; in that case the previously stored channel is kept, not
        ' overwritten.
        If cboLeft.SelectedIndex > -1 Then
            E.ASIOChannel1 = cboLeft.SelectedIndex
        End If

        If cboRight.SelectedIndex > -1 Then
            E.ASIOChannel2 = cboRight.SelectedIndex
        End If
        E.EmergencyFile = txtEmergencyFile.Text
        E.OnSilenceEmergencyFile = chkOnSilenceUseEmergency.Checked
        ' Stored as the raw combo index, so no selection saves -1.
        E.InputDeviceIndex = cboCapture.SelectedIndex
        E.BypassDSP = chkUseDSP.Checked

        E = Nothing

    End Sub

    ''' <summary>
    ''' The order matters: the encoder is updated first so that SaveEncoders writes the new values,
    ''' and Saved is set only after both steps run.
    ''' </summary>
    Private Sub SaveAndApply()
        SaveSettings()
        frmMainNew.SaveEncoders()
        Saved = True
    End Sub

    ''' <summary>
    ''' Closes without calling SaveSettings. An ASIO device choice has, however, already written
    ''' DeviceIndex into MyEncoder through PopulateAsioChannels.
    ''' </summary>
    Private Sub OnCancelClick(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub OnSaveAndCloseClick(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveAndApply()
        Me.Close()

    End Sub

    Private Sub txtEmergencyFile_EditValueChanged(sender As Object, e As EventArgs) Handles txtEmergencyFile.EditValueChanged

    End Sub
    ''' <summary>
    ''' Offers MP3 files and copies the chosen path into the box; cancelling the dialog leaves the
    ''' existing text alone.
    ''' </summary>
    Private Sub BrowseEmergencyFile(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles txtEmergencyFile.ButtonClick

        Using dialog As New OpenFileDialog

            dialog.Title = "Choose Emergency File"
            dialog.InitialDirectory = "C:\"
            dialog.Filter = "MP3 Audio (*.mp3)|*.mp3"
            dialog.FilterIndex = 2
            dialog.RestoreDirectory = True

            ' Show the dialog and get result.
            Dim result As DialogResult = dialog.ShowDialog()

            If result = DialogResult.OK Then
                txtEmergencyFile.Text = dialog.FileName
            End If

        End Using


    End Sub
    Private Sub txtBillboardFile_EditValueChanged(sender As Object, e As EventArgs) Handles txtBillboardFile.EditValueChanged

    End Sub
    ''' <summary>
    ''' Same pattern as the emergency-file browser, restricted to .txt files.
    ''' </summary>
    Private Sub BrowseBillboardFile(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles txtBillboardFile.ButtonClick

        Using dialog As New OpenFileDialog

            dialog.Title = "Choose Billboard Text File"
            dialog.InitialDirectory = "C:\"
            dialog.Filter = "Billboard Text File (*.txt)|*.txt"
            dialog.FilterIndex = 2
            dialog.RestoreDirectory = True

            ' Show the dialog and get result.
            Dim result As DialogResult = dialog.ShowDialog()

            If result = DialogResult.OK Then
                txtBillboardFile.Text = dialog.FileName
            End If

        End Using

    End Sub

    Private Sub txtLogPath_EditValueChanged(sender As Object, e As EventArgs) Handles txtLogPath.EditValueChanged

    End Sub
    ''' <summary>
    ''' Only a confirmed folder choice replaces the log path.
    ''' </summary>
    Private Sub BrowseLogFolder(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles txtLogPath.ButtonClick
        Using dialog As New FolderBrowserDialog

            ' Show the dialog and get result.
            Dim result As DialogResult = dialog.ShowDialog()

            If result = DialogResult.OK Then
                txtLogPath.Text = dialog.SelectedPath
            End If

        End Using

    End Sub

    Private Sub txtDSPFilename_EditValueChanged(sender As Object, e As EventArgs) Handles txtDSPFilename.EditValueChanged

    End Sub
    ''' <summary>
    ''' Same pattern as the other browsers, restricted to .dll files.
    ''' </summary>
    Private Sub BrowseDspPlugin(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles txtDSPFilename.ButtonClick

        Using dialog As New OpenFileDialog

            dialog.Title = "Choose DSP Plugin"
            dialog.InitialDirectory = "C:\"
            dialog.Filter = "DLL Plugin (*.dll)|*.dll"
            dialog.FilterIndex = 2
            dialog.RestoreDirectory = True

            ' Show the dialog and get result.
            Dim result As DialogResult = dialog.ShowDialog()

            If result = DialogResult.OK Then
                txtDSPFilename.Text = dialog.FileName
            End If

        End Using
    End Sub
    Private Sub cmdLogSchedule_Click(sender As Object, e As EventArgs) Handles cmdLogSchedule.Click

    End Sub
    ''' <summary>
    ''' Resets both flags and selects the first navigation entry, which shows the first page through
    ''' SyncNavPageIndex. Changed is cleared after that selection is set. Enter and Esc are wired to
    ''' Save and Cancel.
    ''' </summary>
    Private Sub OnFormLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        Saved = False
        lstLog.SelectedIndex = 0
        Changed = False
        Me.AcceptButton = Me.cmdSave
        Me.CancelButton = Me.cmdCancel

    End Sub

    ''' <summary>
    ''' Device type changes and capture input changes both go through RestoreChannelSelections.
    ''' </summary>
    Private Sub cboDeviceType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDeviceType.SelectedIndexChanged
        RestoreChannelSelections()
    End Sub
    ''' <summary>
    ''' Acts only when the encoder's stored DeviceType is ASIO, not the combo's current value.
    ''' DeviceIndex is written into MyEncoder at once so GetASIOChannels queries the chosen device.
    ''' Both lists get the same names in the same order, so a left or right index maps straight into
    ''' ASIOChannels. Clearing the lists drops any previous channel selection.
    ''' </summary>
    Private Sub PopulateAsioChannels(sender As Object, e As EventArgs) Handles cboDevices.SelectedIndexChanged
        If Not IsNothing(cboDevices.SelectedItem) Then
            Dim d As DeviceItem = cboDevices.SelectedItem
            If MyEncoder.DeviceType = Encoder._DeviceType.ASIO Then
                MyEncoder.DeviceIndex = d.GetDeviceIndex
                MyEncoder.GetASIOChannels()
                cboLeft.Properties.Items.Clear()
                cboRight.Properties.Items.Clear()
                For i = 0 To MyEncoder.ASIOChannels.Count - 1
                    cboLeft.Properties.Items.Add(MyEncoder.ASIOChannels(i))
                    cboRight.Properties.Items.Add(MyEncoder.ASIOChannels(i))
                Next
            End If
        End If

    End Sub
    Private Sub cboCapture_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCapture.SelectedIndexChanged
        RestoreChannelSelections()
    End Sub
    ''' <summary>
    ''' Paints a one-pixel grey line along the top edge, across the sender's full width.
    ''' </summary>
    Private Sub DrawSeparatorLine(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Using linePen As New Pen(ColorTranslator.FromHtml("#929292"), 1)
            e.Graphics.DrawLine(linePen, New Point(0, 0), New Point(sender.Width, 0))
        End Using

    End Sub
    ''' <summary>
    ''' List position maps directly to page index, so the list entries and the navigation pages must
    ''' stay in the same order.
    ''' </summary>
    Private Sub SyncNavPageIndex(sender As Object, e As EventArgs) Handles lstLog.SelectedIndexChanged
        navFrame.SelectedPageIndex = sender.SelectedIndex
    End Sub

    ''' <summary>
    ''' Shows the SID box with a label that fits the server type and hides it for ShoutCast 1. Other
    ''' indices leave visibility as it was, and every change marks the form as Changed.
    ''' </summary>
    Private Sub UpdateMountFieldsVisibility(sender As Object, e As EventArgs) Handles cboServerType.SelectedIndexChanged
        Select Case cboServerType.SelectedIndex
            Case Encoder._ServerType.IceCast
                lblMountID.Visible = True
                txtSID.Visible = True
                lblMountID.Text = "Mount Name"

            Case Encoder._ServerType.ShoutCastV1
                lblMountID.Visible = False
                txtSID.Visible = False

            Case Encoder._ServerType.ShoutCastV2
                lblMountID.Visible = True
                txtSID.Visible = True
                lblMountID.Text = "SID"
        End Select
        Changed = True
    End Sub
    ''' <summary>
    ''' Sets the Changed flag. Username, description, log and several other fields have no such
    ''' handler, so edits to them alone leave Changed False.
    ''' </summary>
    Private Sub cboEncodeType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboEncodeType.SelectedIndexChanged
        Changed = True
    End Sub
    Private Sub txtStreamURL_EditValueChanged(sender As Object, e As EventArgs) Handles txtStreamURL.EditValueChanged
        Changed = True
    End Sub
    Private Sub spnPort_EditValueChanged(sender As Object, e As EventArgs) Handles spnPort.EditValueChanged
        Changed = True
    End Sub
    Private Sub txtSID_EditValueChanged(sender As Object, e As EventArgs) Handles txtSID.EditValueChanged
        Changed = True
    End Sub
    Private Sub txtPassword_EditValueChanged(sender As Object, e As EventArgs) Handles txtPassword.EditValueChanged
        Changed = True
    End Sub
    Private Sub cboBitrate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBitrate.SelectedIndexChanged
        Changed = True
    End Sub
    Private Sub cboFrequency_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFrequency.SelectedIndexChanged
        Changed = True
    End Sub
    Private Sub cboChannels_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboChannels.SelectedIndexChanged
        Changed = True
    End Sub
    Private Sub txtTitle_EditValueChanged(sender As Object, e As EventArgs) Handles txtTitle.EditValueChanged
        Changed = True
    End Sub
    Private Sub txtWebURL_EditValueChanged(sender As Object, e As EventArgs) Handles txtWebURL.EditValueChanged
        Changed = True
    End Sub
    Private Sub txtGenre_EditValueChanged(sender As Object, e As EventArgs) Handles txtGenre.EditValueChanged
        Changed = True
    End Sub
    Private Sub chkPublic_CheckedChanged(sender As Object, e As EventArgs) Handles chkPublic.CheckedChanged
        Changed = True
    End Sub
    ''' <summary>
    ''' The stats panel is visible only when option 1 is selected.
    ''' </summary>
    Private Sub UpdateStatsPanelVisibility(sender As Object, e As EventArgs) Handles rdoStats.SelectedIndexChanged
        pnlStats.Visible = rdoStats.SelectedIndex = 1
    End Sub
    Private Sub pageStation_Paint(sender As Object, e As PaintEventArgs) Handles pageStation.Paint

    End Sub
    Private Sub chkDelayMetaData_CheckedChanged(sender As Object, e As EventArgs) Handles chkDelayMetaData.CheckedChanged
        Changed = True
    End Sub
    Private Sub spnDelayMetaData_EditValueChanged(sender As Object, e As EventArgs) Handles spnDelayMetaData.EditValueChanged
        Changed = True
    End Sub
    Private Sub chkUseDSP_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseDSP.CheckedChanged
        Changed = True
    End Sub
End Class
