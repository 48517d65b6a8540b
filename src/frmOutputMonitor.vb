' Dialog for choosing an output monitor device through BASS: the constructor lists the devices,
' loading restores the saved device name and enable flag, and saving stores both and sets OK so
' callers can tell a save from a cancel.
Imports Un4seen.Bass
Imports Un4seen.Bass.Bass
Public Class frmOutputMonitor
    Private blnOK As Boolean = False

    Public ReadOnly Property OK As Boolean
        Get
            Return blnOK
        End Get
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        LoadAllDevices()


    End Sub

    Private Function LoadAllDevices()

        ' Resume Next applies only when IsDebugMode() is False.
        If AppHost.AppHelpers.IsDebugMode() = True Then
        Else
            On Error Resume Next
        End If

        cboDevices.Properties.Items.Clear()

        Dim i As Integer

        ' Starts at 1 and stops before the device count, so device index 0 is never listed; each
        ' item keeps its BASS index.
        For i = 1 To BASS_GetDeviceCount - 1
            Dim oData As BASS_DEVICEINFO = BASS_GetDeviceInfo(i)
            If Not oData Is Nothing Then
                cboDevices.Properties.Items.Add(New DeviceInfo(oData.name, i, DriverType.WASAPI, 0, 0))
            End If
        Next i

    End Function


    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmOutputMonitor_Load(sender As Object, e As EventArgs) Handles Me.Load
        cboDevices.Text = CStr(AppHost.AppHelpers.ReadSetting("Settings", "OutputMonitor", ""))
        chkEnable.Checked = CBool(AppHost.AppHelpers.ReadSetting("Settings", "OutputMonitorEnable", 0))
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' Set before closing; the cancel path leaves it False.
        blnOK = True
        AppHost.AppHelpers.SaveSetting("Settings", "OutputMonitor", cboDevices.Text)
        AppHost.AppHelpers.SaveSetting("Settings", "OutputMonitorEnable", chkEnable.Checked)

        Me.Close()
    End Sub
End Class
