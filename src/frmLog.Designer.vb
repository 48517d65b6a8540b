<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLog
    Inherits DevExpress.XtraEditors.XtraForm

    'DevExpress.XtraEditors.XtraForm overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLog))
        Me.FormAssistant1 = New DevExpress.XtraBars.FormAssistant()
        Me.lstLog = New DevExpress.XtraEditors.ListBoxControl()
        Me.cmdClose = New DevExpress.XtraEditors.SimpleButton()
        Me.tglFollowLog = New DevExpress.XtraEditors.ToggleSwitch()
        CType(Me.lstLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tglFollowLog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstLog
        '
        Me.lstLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLog.Appearance.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLog.Appearance.Options.UseFont = True
        Me.lstLog.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLog.HorizontalScrollbar = True
        Me.lstLog.ItemAutoHeight = True
        Me.lstLog.Location = New System.Drawing.Point(12, 12)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.ShowFocusRect = False
        Me.lstLog.Size = New System.Drawing.Size(777, 288)
        Me.lstLog.TabIndex = 0
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Appearance.Options.UseFont = True
        Me.cmdClose.Location = New System.Drawing.Point(651, 306)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(138, 32)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "&Close"
        '
        'tglFollowLog
        '
        Me.tglFollowLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tglFollowLog.Location = New System.Drawing.Point(12, 310)
        Me.tglFollowLog.Name = "tglFollowLog"
        Me.tglFollowLog.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tglFollowLog.Properties.Appearance.Options.UseFont = True
        Me.tglFollowLog.Properties.OffText = " Don't follow the log"
        Me.tglFollowLog.Properties.OnText = " Follow the log"
        Me.tglFollowLog.Size = New System.Drawing.Size(200, 25)
        Me.tglFollowLog.TabIndex = 2
        '
        'frmLog
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(801, 350)
        Me.Controls.Add(Me.tglFollowLog)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lstLog)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderEffect = DevExpress.XtraEditors.FormBorderEffect.Shadow
        Me.IconOptions.Icon = CType(resources.GetObject("frmLog.IconOptions.Icon"), System.Drawing.Icon)
        Me.IconOptions.Image = CType(resources.GetObject("frmLog.IconOptions.Image"), System.Drawing.Image)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmLog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Log"
        CType(Me.lstLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tglFollowLog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FormAssistant1 As DevExpress.XtraBars.FormAssistant
    Friend WithEvents lstLog As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents cmdClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tglFollowLog As DevExpress.XtraEditors.ToggleSwitch
End Class
