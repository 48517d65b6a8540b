<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainNew
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, and managed objects must
            ' not be touched. _components is Nothing if InitializeComponent never ran.
            If disposing AndAlso _components IsNot Nothing Then
                ' Only components created with Me._components are released here: the two designer
                ' timers, NotifyIcon1 and DefaultLookAndFeel1.
                _components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form is still disposed if releasing a component
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainNew))
        Me.FormAssistant1 = New DevExpress.XtraBars.FormAssistant()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me._components)
        Me.pnlEncoders = New DevExpress.XtraEditors.XtraScrollableControl()
        Me.pnlControl = New System.Windows.Forms.Panel()
        Me.cmdSettings = New GaltaVia.AppButton()
        Me.cmdLog = New GaltaVia.AppButton()
        Me.cmdAdd = New GaltaVia.AppButton()
        Me.cmdStopAll = New GaltaVia.AppButton()
        Me.cmdCopy = New GaltaVia.AppButton()
        Me.cmdStartAll = New GaltaVia.AppButton()
        Me.cmdDelete = New GaltaVia.AppButton()
        Me.cmdEdit = New GaltaVia.AppButton()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.barLeft = New GaltaVia.AudioMeter()
        Me.barRight = New GaltaVia.AudioMeter()
        Me.lblInformation = New System.Windows.Forms.Label()
        Me.pctIcon = New System.Windows.Forms.PictureBox()
        Me.lblEncoders = New System.Windows.Forms.Label()
        Me.lblEncoderCount = New System.Windows.Forms.Label()
        Me.tmrMaintenance = New System.Windows.Forms.Timer(Me._components)
        Me.tmrLogMessage = New System.Windows.Forms.Timer(Me._components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me._components)
        Me.pnlControl.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        CType(Me.pctIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FormAssistant1
        '
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "Office 2016 Black"
        '
        'pnlEncoders
        '
        Me.pnlEncoders.AllowTouchScroll = True
        Me.pnlEncoders.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer))
        Me.pnlEncoders.Appearance.Options.UseBackColor = True
        Me.pnlEncoders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEncoders.InvertTouchScroll = True
        Me.pnlEncoders.Location = New System.Drawing.Point(0, 139)
        Me.pnlEncoders.Name = "pnlEncoders"
        Me.pnlEncoders.Size = New System.Drawing.Size(790, 289)
        Me.pnlEncoders.TabIndex = 11
        '
        'pnlControl
        '
        Me.pnlControl.AllowDrop = True
        Me.pnlControl.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.pnlControl.Controls.Add(Me.cmdSettings)
        Me.pnlControl.Controls.Add(Me.cmdLog)
        Me.pnlControl.Controls.Add(Me.cmdAdd)
        Me.pnlControl.Controls.Add(Me.cmdStopAll)
        Me.pnlControl.Controls.Add(Me.cmdCopy)
        Me.pnlControl.Controls.Add(Me.cmdStartAll)
        Me.pnlControl.Controls.Add(Me.cmdDelete)
        Me.pnlControl.Controls.Add(Me.cmdEdit)
        Me.pnlControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlControl.Location = New System.Drawing.Point(0, 0)
        Me.pnlControl.Name = "pnlControl"
        Me.pnlControl.Size = New System.Drawing.Size(790, 139)
        Me.pnlControl.TabIndex = 13
        '
        'cmdSettings
        '
        Me.cmdSettings.BackColor = System.Drawing.Color.Transparent
        Me.cmdSettings.BorderRadius = 15
        Me.cmdSettings.Checked = False
        Me.cmdSettings.CheckedFillColor = System.Drawing.Color.Empty
        Me.cmdSettings.CheckedFillColor2 = System.Drawing.Color.Empty
        Me.cmdSettings.FillColor = System.Drawing.Color.Transparent
        Me.cmdSettings.FillColor2 = System.Drawing.Color.Transparent
        Me.cmdSettings.Image = Global.AudioResources.ImageResources.Settings
        Me.cmdSettings.ImageOpacity = 0.0!
        Me.cmdSettings.ImagePadding = 20
        Me.cmdSettings.Location = New System.Drawing.Point(704, 12)
        Me.cmdSettings.Margin = New System.Windows.Forms.Padding(10, 15, 10, 15)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(61, 109)
        Me.cmdSettings.TabIndex = 15
        Me.cmdSettings.Text = "Settings"
        Me.cmdSettings.Tooltip = ""
        '
        'cmdLog
        '
        Me.cmdLog.BackColor = System.Drawing.Color.Transparent
        Me.cmdLog.BorderRadius = 15
        Me.cmdLog.Checked = False
        Me.cmdLog.CheckedFillColor = System.Drawing.Color.Empty
        Me.cmdLog.CheckedFillColor2 = System.Drawing.Color.Empty
        Me.cmdLog.FillColor = System.Drawing.Color.Transparent
        Me.cmdLog.FillColor2 = System.Drawing.Color.Transparent
        Me.cmdLog.Image = Global.AudioResources.ImageResources.Log
        Me.cmdLog.ImageOpacity = 0.0!
        Me.cmdLog.ImagePadding = 20
        Me.cmdLog.Location = New System.Drawing.Point(607, 12)
        Me.cmdLog.Margin = New System.Windows.Forms.Padding(10, 15, 10, 15)
        Me.cmdLog.Name = "cmdLog"
        Me.cmdLog.Size = New System.Drawing.Size(61, 109)
        Me.cmdLog.TabIndex = 14
        Me.cmdLog.Text = "Log"
        Me.cmdLog.Tooltip = ""
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.Color.Transparent
        Me.cmdAdd.BorderRadius = 15
        Me.cmdAdd.Checked = False
        Me.cmdAdd.CheckedFillColor = System.Drawing.Color.Empty
        Me.cmdAdd.CheckedFillColor2 = System.Drawing.Color.Empty
        Me.cmdAdd.FillColor = System.Drawing.Color.Transparent
        Me.cmdAdd.FillColor2 = System.Drawing.Color.Transparent
        Me.cmdAdd.Image = Global.AudioResources.ImageResources.Add
        Me.cmdAdd.ImageOpacity = 0.0!
        Me.cmdAdd.ImagePadding = 20
        Me.cmdAdd.Location = New System.Drawing.Point(25, 12)
        Me.cmdAdd.Margin = New System.Windows.Forms.Padding(10, 15, 10, 15)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(61, 109)
        Me.cmdAdd.TabIndex = 8
        Me.cmdAdd.Text = "Add Encoder"
        Me.cmdAdd.Tooltip = ""
        '
        'cmdStopAll
        '
        Me.cmdStopAll.BackColor = System.Drawing.Color.Transparent
        Me.cmdStopAll.BorderRadius = 15
        Me.cmdStopAll.Checked = False
        Me.cmdStopAll.CheckedFillColor = System.Drawing.Color.Empty
        Me.cmdStopAll.CheckedFillColor2 = System.Drawing.Color.Empty
        Me.cmdStopAll.FillColor = System.Drawing.Color.Transparent
        Me.cmdStopAll.FillColor2 = System.Drawing.Color.Transparent
        Me.cmdStopAll.Image = Global.AudioResources.ImageResources.StopButton
        Me.cmdStopAll.ImageOpacity = 0.0!
        Me.cmdStopAll.ImagePadding = 20
        Me.cmdStopAll.Location = New System.Drawing.Point(510, 12)
        Me.cmdStopAll.Margin = New System.Windows.Forms.Padding(10, 15, 10, 15)
        Me.cmdStopAll.Name = "cmdStopAll"
        Me.cmdStopAll.Size = New System.Drawing.Size(61, 109)
        Me.cmdStopAll.TabIndex = 13
        Me.cmdStopAll.Text = "Stop All Encoders"
        Me.cmdStopAll.Tooltip = ""
        '
        'cmdCopy
        '
        Me.cmdCopy.BackColor = System.Drawing.Color.Transparent
        Me.cmdCopy.BorderRadius = 15
        Me.cmdCopy.Checked = False
        Me.cmdCopy.CheckedFillColor = System.Drawing.Color.Empty
        Me.cmdCopy.CheckedFillColor2 = System.Drawing.Color.Empty
        Me.cmdCopy.FillColor = System.Drawing.Color.Transparent
        Me.cmdCopy.FillColor2 = System.Drawing.Color.Transparent
        Me.cmdCopy.Image = Global.AudioResources.ImageResources.Copy
        Me.cmdCopy.ImageOpacity = 0.0!
        Me.cmdCopy.ImagePadding = 20
        Me.cmdCopy.Location = New System.Drawing.Point(122, 12)
        Me.cmdCopy.Margin = New System.Windows.Forms.Padding(10, 15, 10, 15)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(61, 109)
        Me.cmdCopy.TabIndex = 9
        Me.cmdCopy.Text = "Copy Encoder"
        Me.cmdCopy.Tooltip = ""
        '
        'cmdStartAll
        '
        Me.cmdStartAll.BackColor = System.Drawing.Color.Transparent
        Me.cmdStartAll.BorderRadius = 15
        Me.cmdStartAll.Checked = False
        Me.cmdStartAll.CheckedFillColor = System.Drawing.Color.Empty
        Me.cmdStartAll.CheckedFillColor2 = System.Drawing.Color.Empty
        Me.cmdStartAll.FillColor = System.Drawing.Color.Transparent
        Me.cmdStartAll.FillColor2 = System.Drawing.Color.Transparent
        Me.cmdStartAll.Image = Global.AudioResources.ImageResources.Play
        Me.cmdStartAll.ImageOpacity = 0.0!
        Me.cmdStartAll.ImagePadding = 20
        Me.cmdStartAll.Location = New System.Drawing.Point(413, 12)
        Me.cmdStartAll.Margin = New System.Windows.Forms.Padding(10, 15, 10, 15)
        Me.cmdStartAll.Name = "cmdStartAll"
        Me.cmdStartAll.Size = New System.Drawing.Size(61, 109)
        Me.cmdStartAll.TabIndex = 12
        Me.cmdStartAll.Text = "Start All Encoders"
        Me.cmdStartAll.Tooltip = ""
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.Color.Transparent
        Me.cmdDelete.BorderRadius = 15
        Me.cmdDelete.Checked = False
        Me.cmdDelete.CheckedFillColor = System.Drawing.Color.Empty
        Me.cmdDelete.CheckedFillColor2 = System.Drawing.Color.Empty
        Me.cmdDelete.FillColor = System.Drawing.Color.Transparent
        Me.cmdDelete.FillColor2 = System.Drawing.Color.Transparent
        Me.cmdDelete.Image = Global.AudioResources.ImageResources.Delete
        Me.cmdDelete.ImageOpacity = 0.0!
        Me.cmdDelete.ImagePadding = 20
        Me.cmdDelete.Location = New System.Drawing.Point(219, 12)
        Me.cmdDelete.Margin = New System.Windows.Forms.Padding(10, 15, 10, 15)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(61, 109)
        Me.cmdDelete.TabIndex = 10
        Me.cmdDelete.Text = "Delete Encoder"
        Me.cmdDelete.Tooltip = ""
        '
        'cmdEdit
        '
        Me.cmdEdit.BackColor = System.Drawing.Color.Transparent
        Me.cmdEdit.BorderRadius = 15
        Me.cmdEdit.Checked = False
        Me.cmdEdit.CheckedFillColor = System.Drawing.Color.Empty
        Me.cmdEdit.CheckedFillColor2 = System.Drawing.Color.Empty
        Me.cmdEdit.FillColor = System.Drawing.Color.Transparent
        Me.cmdEdit.FillColor2 = System.Drawing.Color.Transparent
        Me.cmdEdit.Image = Global.AudioResources.ImageResources.Edit
        Me.cmdEdit.ImageOpacity = 0.0!
        Me.cmdEdit.ImagePadding = 20
        Me.cmdEdit.Location = New System.Drawing.Point(316, 12)
        Me.cmdEdit.Margin = New System.Windows.Forms.Padding(10, 15, 10, 15)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(61, 109)
        Me.cmdEdit.TabIndex = 11
        Me.cmdEdit.Text = "Edit Encoder"
        Me.cmdEdit.Tooltip = ""
        '
        'pnlFooter
        '
        Me.pnlFooter.AllowDrop = True
        Me.pnlFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.pnlFooter.Controls.Add(Me.barLeft)
        Me.pnlFooter.Controls.Add(Me.barRight)
        Me.pnlFooter.Controls.Add(Me.lblInformation)
        Me.pnlFooter.Controls.Add(Me.pctIcon)
        Me.pnlFooter.Controls.Add(Me.lblEncoders)
        Me.pnlFooter.Controls.Add(Me.lblEncoderCount)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 428)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(790, 39)
        Me.pnlFooter.TabIndex = 15
        '
        'barLeft
        '
        Me.barLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.barLeft.Border = True
        Me.barLeft.ColorJustOver = System.Drawing.Color.Orange
        Me.barLeft.ColorLower = System.Drawing.Color.Green
        Me.barLeft.ColorMiddle = System.Drawing.Color.GreenYellow
        Me.barLeft.ColorPeak = System.Drawing.Color.Red
        Me.barLeft.DampLevel = 2.0!
        Me.barLeft.Gloss = True
        Me.barLeft.Location = New System.Drawing.Point(568, 10)
        Me.barLeft.Margin = New System.Windows.Forms.Padding(3, 11, 3, 11)
        Me.barLeft.Name = "barLeft"
        Me.barLeft.Orientation = EnumOrientation.Horizontal
        Me.barLeft.Rails = True
        Me.barLeft.RailsReversed = True
        Me.barLeft.RailsWidth = 4
        Me.barLeft.ReduceGraphicUsage = False
        Me.barLeft.SegmentCount = 15
        Me.barLeft.Segments = True
        Me.barLeft.Size = New System.Drawing.Size(210, 8)
        Me.barLeft.SolidSegments = True
        Me.barLeft.TabIndex = 105
        Me.barLeft.Value = 0.0!
        '
        'barRight
        '
        Me.barRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.barRight.Border = True
        Me.barRight.ColorJustOver = System.Drawing.Color.Orange
        Me.barRight.ColorLower = System.Drawing.Color.Green
        Me.barRight.ColorMiddle = System.Drawing.Color.GreenYellow
        Me.barRight.ColorPeak = System.Drawing.Color.Red
        Me.barRight.DampLevel = 2.0!
        Me.barRight.Gloss = True
        Me.barRight.Location = New System.Drawing.Point(568, 20)
        Me.barRight.Margin = New System.Windows.Forms.Padding(3, 14, 3, 14)
        Me.barRight.Name = "barRight"
        Me.barRight.Orientation = EnumOrientation.Horizontal
        Me.barRight.Rails = True
        Me.barRight.RailsReversed = True
        Me.barRight.RailsWidth = 4
        Me.barRight.ReduceGraphicUsage = False
        Me.barRight.SegmentCount = 15
        Me.barRight.Segments = True
        Me.barRight.Size = New System.Drawing.Size(210, 8)
        Me.barRight.SolidSegments = True
        Me.barRight.TabIndex = 106
        Me.barRight.Value = 0.0!
        '
        'lblInformation
        '
        Me.lblInformation.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInformation.AutoEllipsis = True
        Me.lblInformation.BackColor = System.Drawing.Color.Transparent
        Me.lblInformation.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInformation.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblInformation.Location = New System.Drawing.Point(192, 13)
        Me.lblInformation.Name = "lblInformation"
        Me.lblInformation.Size = New System.Drawing.Size(277, 15)
        Me.lblInformation.TabIndex = 103
        Me.lblInformation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pctIcon
        '
        Me.pctIcon.BackColor = System.Drawing.Color.Transparent
        Me.pctIcon.Location = New System.Drawing.Point(152, 7)
        Me.pctIcon.Name = "pctIcon"
        Me.pctIcon.Size = New System.Drawing.Size(26, 26)
        Me.pctIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctIcon.TabIndex = 102
        Me.pctIcon.TabStop = False
        '
        'lblEncoders
        '
        Me.lblEncoders.AutoSize = True
        Me.lblEncoders.BackColor = System.Drawing.Color.Transparent
        Me.lblEncoders.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEncoders.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblEncoders.Location = New System.Drawing.Point(12, 15)
        Me.lblEncoders.Name = "lblEncoders"
        Me.lblEncoders.Size = New System.Drawing.Size(60, 15)
        Me.lblEncoders.TabIndex = 0
        Me.lblEncoders.Text = "Encoders"
        '
        'lblEncoderCount
        '
        Me.lblEncoderCount.BackColor = System.Drawing.Color.Transparent
        Me.lblEncoderCount.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEncoderCount.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblEncoderCount.Location = New System.Drawing.Point(66, 8)
        Me.lblEncoderCount.Name = "lblEncoderCount"
        Me.lblEncoderCount.Size = New System.Drawing.Size(44, 25)
        Me.lblEncoderCount.TabIndex = 104
        Me.lblEncoderCount.Text = "0"
        Me.lblEncoderCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tmrMaintenance
        '
        Me.tmrMaintenance.Enabled = True
        Me.tmrMaintenance.Interval = 5000
        '
        'tmrLogMessage
        '
        Me.tmrLogMessage.Enabled = True
        Me.tmrLogMessage.Interval = 1000
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "LiveStream"
        '
        'frmMainNew
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(790, 467)
        Me.Controls.Add(Me.pnlEncoders)
        Me.Controls.Add(Me.pnlControl)
        Me.Controls.Add(Me.pnlFooter)
        Me.FormBorderEffect = DevExpress.XtraEditors.FormBorderEffect.Shadow
        Me.IconOptions.Icon = CType(resources.GetObject("frmMainNew.IconOptions.Icon"), System.Drawing.Icon)
        Me.IconOptions.Image = CType(resources.GetObject("frmMainNew.IconOptions.Image"), System.Drawing.Image)
        Me.MinimumSize = New System.Drawing.Size(792, 500)
        Me.Name = "frmMainNew"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LiveStream"
        Me.pnlControl.ResumeLayout(False)
        Me.pnlFooter.ResumeLayout(False)
        Me.pnlFooter.PerformLayout()
        CType(Me.pctIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FormAssistant1 As DevExpress.XtraBars.FormAssistant
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents pnlEncoders As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents pnlControl As Panel
    Friend WithEvents pnlFooter As Panel
    Friend WithEvents lblEncoders As Label
    Friend WithEvents tmrMaintenance As Timer
    Friend WithEvents lblInformation As Label
    Friend WithEvents pctIcon As PictureBox
    Friend WithEvents lblEncoderCount As Label
    Friend WithEvents tmrLogMessage As Timer
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents barRight As AudioMeter
    Friend WithEvents barLeft As AudioMeter

#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents cmdAdd As AppButton
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents cmdSettings As AppButton
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents cmdLog As AppButton
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents cmdStopAll As AppButton
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents cmdStartAll As AppButton
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents cmdEdit As AppButton
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents cmdDelete As AppButton
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents cmdCopy As AppButton
#Enable Warning IDE1006 ' Naming Styles

    Private _currentMetadata As String
    Private UpdateIsAvailable As Boolean
    Private _selectedEncoderName As String
    Private _metaTitle As String
    Private _levelTick As Integer
    Private _leftLevel As Integer
    Private _rightLevel As Integer
    Friend WithEvents tmrEncoders As Timer
    Friend WithEvents tmrLevels As Timer
    Friend WithEvents tmrMeta As Timer
    Friend WithEvents tmrStart As Timer

    Friend WithEvents SockServer As SocketTools.InternetServer
    Friend WithEvents SockMeta As SocketTools.InternetServer

    ''' <summary>
    ''' BASS handles are Integers, and BASS returns 0 when a call fails. These fields also start at
    ''' 0 before anything is assigned.
    ''' </summary>
    Private _encoderHandle As Integer
    Private _logIndex As Integer
    Friend WithEvents tmrLog As Timer
    Private _lastTimerMinute As Integer
    Private _logStartTime As Date
    Private _mainStreamHandle As Integer
    Private _mixerChannelHandle As Integer
    Private _peakCount As Integer
    Private _forceTimerTick As Boolean
    Private _logSplitMinutes As Integer
    Private _lastCheckTime As Date
    Friend WithEvents tmrCheck As Timer
    Private _outputMonitorStream As Integer
    Private InitDevice As Boolean

End Class
