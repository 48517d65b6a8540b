<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlEncoder
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tglActive = New DevExpress.XtraEditors.ToggleSwitch()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblPeakListeners = New System.Windows.Forms.Label()
        Me.pctStatus = New System.Windows.Forms.PictureBox()
        Me.lblCurrentListeners = New System.Windows.Forms.Label()
        Me.CurrentListeners = New System.Windows.Forms.Label()
        Me.PeakListeners = New System.Windows.Forms.Label()
        Me.lblUptime = New System.Windows.Forms.Label()
        CType(Me.tglActive.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tglActive
        '
        Me.tglActive.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.tglActive.Location = New System.Drawing.Point(20, 23)
        Me.tglActive.Name = "tglActive"
        Me.tglActive.Properties.AllowFocused = False
        Me.tglActive.Properties.AllowThumbAnimation = False
        Me.tglActive.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tglActive.Properties.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(78, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.tglActive.Properties.Appearance.Options.UseFont = True
        Me.tglActive.Properties.Appearance.Options.UseForeColor = True
        Me.tglActive.Properties.LookAndFeel.SkinName = "Office 2016 Black"
        Me.tglActive.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.tglActive.Properties.OffText = " Off"
        Me.tglActive.Properties.OnText = " On"
        Me.tglActive.Size = New System.Drawing.Size(95, 25)
        Me.tglActive.TabIndex = 74
        '
        'lblName
        '
        Me.lblName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblName.AutoEllipsis = True
        Me.lblName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblName.Location = New System.Drawing.Point(172, 13)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(438, 24)
        Me.lblName.TabIndex = 75
        Me.lblName.Text = "Name"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPeakListeners
        '
        Me.lblPeakListeners.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblPeakListeners.BackColor = System.Drawing.Color.Transparent
        Me.lblPeakListeners.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPeakListeners.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblPeakListeners.Location = New System.Drawing.Point(734, 43)
        Me.lblPeakListeners.Name = "lblPeakListeners"
        Me.lblPeakListeners.Size = New System.Drawing.Size(93, 13)
        Me.lblPeakListeners.TabIndex = 76
        Me.lblPeakListeners.Text = "Peak Listeners"
        Me.lblPeakListeners.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pctStatus
        '
        Me.pctStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pctStatus.BackColor = System.Drawing.Color.Transparent
        Me.pctStatus.Image = Global.AudioResources.ImageResources.RedLED
        Me.pctStatus.Location = New System.Drawing.Point(128, 22)
        Me.pctStatus.Name = "pctStatus"
        Me.pctStatus.Size = New System.Drawing.Size(28, 29)
        Me.pctStatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctStatus.TabIndex = 77
        Me.pctStatus.TabStop = False
        '
        'lblCurrentListeners
        '
        Me.lblCurrentListeners.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblCurrentListeners.BackColor = System.Drawing.Color.Transparent
        Me.lblCurrentListeners.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentListeners.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblCurrentListeners.Location = New System.Drawing.Point(615, 43)
        Me.lblCurrentListeners.Name = "lblCurrentListeners"
        Me.lblCurrentListeners.Size = New System.Drawing.Size(109, 13)
        Me.lblCurrentListeners.TabIndex = 79
        Me.lblCurrentListeners.Text = "Current Listeners"
        Me.lblCurrentListeners.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CurrentListeners
        '
        Me.CurrentListeners.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CurrentListeners.BackColor = System.Drawing.Color.Transparent
        Me.CurrentListeners.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentListeners.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.CurrentListeners.Location = New System.Drawing.Point(618, 8)
        Me.CurrentListeners.Name = "CurrentListeners"
        Me.CurrentListeners.Size = New System.Drawing.Size(106, 33)
        Me.CurrentListeners.TabIndex = 81
        Me.CurrentListeners.Text = "0"
        Me.CurrentListeners.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PeakListeners
        '
        Me.PeakListeners.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PeakListeners.BackColor = System.Drawing.Color.Transparent
        Me.PeakListeners.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PeakListeners.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.PeakListeners.Location = New System.Drawing.Point(730, 8)
        Me.PeakListeners.Name = "PeakListeners"
        Me.PeakListeners.Size = New System.Drawing.Size(100, 33)
        Me.PeakListeners.TabIndex = 82
        Me.PeakListeners.Text = "0"
        Me.PeakListeners.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUptime
        '
        Me.lblUptime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUptime.AutoEllipsis = True
        Me.lblUptime.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUptime.ForeColor = System.Drawing.Color.Silver
        Me.lblUptime.Location = New System.Drawing.Point(172, 39)
        Me.lblUptime.Name = "lblUptime"
        Me.lblUptime.Size = New System.Drawing.Size(438, 14)
        Me.lblUptime.TabIndex = 83
        Me.lblUptime.Text = "Not Connected"
        Me.lblUptime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblUptime.Visible = False
        '
        'ctlEncoder
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.Controls.Add(Me.lblUptime)
        Me.Controls.Add(Me.lblCurrentListeners)
        Me.Controls.Add(Me.pctStatus)
        Me.Controls.Add(Me.CurrentListeners)
        Me.Controls.Add(Me.lblPeakListeners)
        Me.Controls.Add(Me.tglActive)
        Me.Controls.Add(Me.PeakListeners)
        Me.Controls.Add(Me.lblName)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "ctlEncoder"
        Me.Size = New System.Drawing.Size(841, 71)
        CType(Me.tglActive.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tglActive As DevExpress.XtraEditors.ToggleSwitch
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblPeakListeners As System.Windows.Forms.Label
    Friend WithEvents pctStatus As System.Windows.Forms.PictureBox
    Friend WithEvents lblCurrentListeners As Label
    Friend WithEvents CurrentListeners As Label
    Friend WithEvents PeakListeners As Label
    Friend WithEvents lblUptime As Label
End Class
