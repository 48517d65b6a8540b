' Sets up a form for creating, editing or copying an encoder. Each entry method sets EditMode and
' MyEncoder before calling LoadSettings, so LoadSettings fills the controls from whichever encoder
' was just assigned. The device lists come from the main form's shared MainEncoder, re-initialized
' with the selected device type and capture mode.
Imports DevExpress.XtraEditors

Partial Public Class frmEncoder
    Inherits DevExpress.XtraEditors.XtraForm

    Public Saved As Boolean = False
    Public Changed As Boolean = True

    Public Sub New()

        InitializeComponent()

    End Sub

    Public Sub NewEncoder()

        EditMode = _EditMode.[New]
        MyEncoder = New Encoder
        Call LoadSettings()

        ' These run after LoadSettings, so a new encoder always starts with both ports at 8000,
        ' whatever was loaded.
        spnPort.Value = 8000
        spnStatPort.Value = 8000

    End Sub

    Public Sub EditEncoder(ByVal enc As Encoder)

        EditMode = _EditMode.Edit
        MyEncoder = enc
        Call LoadSettings()

    End Sub

    Public Sub CopyEncoder(ByVal enco As Encoder)

        EditMode = _EditMode.[New]

        MyEncoder = New Encoder
        ' GetFields returns only public fields, so the copy sets each field by name; properties
        ' are not copied.
        Dim members As System.Reflection.FieldInfo() = enco.GetType().GetFields()
        For Each member As System.Reflection.FieldInfo In members
            If (member.IsPublic) Then CallByName(MyEncoder, member.Name, CallType.Set, member.GetValue(enco))
        Next

        Call LoadSettings()
        txtDescription.Text += " (Copy)"

    End Sub

    Private Sub PopulateDevices()

        Dim DeviceList As Encoder = frmMainNew.MainEncoder
        ' Capture index 0 is passed as True, any other index as False.
        DeviceList.Init(cboDeviceType.SelectedIndex, cboCapture.SelectedIndex = 0)

        cboDevices.Properties.Items.Clear()
        For Each Device In DeviceList.Devices
            cboDevices.Properties.Items.Add(New DeviceItem(Device.Value, Device.Key))
        Next

        cboLeft.Visible = DeviceList.DeviceType = Encoder._DeviceType.ASIO
        lblLeft.Visible = cboLeft.Visible
        cboRight.Visible = DeviceList.DeviceType = Encoder._DeviceType.ASIO
        lblRight.Visible = cboRight.Visible

    End Sub

    Private Sub RestoreChannelSelections()

        Call PopulateDevices()

        ' A missing setting reads as 0, and a stored index is used only when it is below the item
        ' count.
        If Val(AppHost.AppHelpers.ReadSetting("Settings", "ASIOChannel1", "0")) < cboLeft.Properties.Items.Count Then
            cboLeft.SelectedIndex = CInt(Val(AppHost.AppHelpers.ReadSetting("Settings", "ASIOChannel1", "")))
        End If
        If Val(AppHost.AppHelpers.ReadSetting("Settings", "ASIOChannel2", "0")) < cboRight.Properties.Items.Count Then
            cboRight.SelectedIndex = CInt(Val(AppHost.AppHelpers.ReadSetting("Settings", "ASIOChannel2", "")))
        End If
        If cboDevices.Properties.Items.Count > 0 Then cboDevices.SelectedIndex = 0


    End Sub


End Class
