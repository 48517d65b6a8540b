<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmergencyFile
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEmergencyFile))
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.spnValue = New DevExpress.XtraEditors.SpinEdit()
        Me.rboIncrement = New DevExpress.XtraEditors.RadioGroup()
        Me.lblMulti = New System.Windows.Forms.Label()
        CType(Me.spnValue.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rboIncrement.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSave
        '
        Me.cmdSave.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.Appearance.Options.UseFont = True
        Me.cmdSave.Location = New System.Drawing.Point(95, 104)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(103, 32)
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "&Cancel"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimpleButton1.Appearance.Options.UseFont = True
        Me.SimpleButton1.Location = New System.Drawing.Point(204, 104)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(103, 32)
        Me.SimpleButton1.TabIndex = 2
        Me.SimpleButton1.Text = "&Save"
        '
        'spnValue
        '
        Me.spnValue.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spnValue.Location = New System.Drawing.Point(126, 39)
        Me.spnValue.Name = "spnValue"
        Me.spnValue.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spnValue.Properties.Appearance.Options.UseFont = True
        Me.spnValue.Properties.Appearance.Options.UseTextOptions = True
        Me.spnValue.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.spnValue.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spnValue.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.spnValue.Properties.IsFloatValue = False
        Me.spnValue.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spnValue.Properties.MaskSettings.Set("mask", "d")
        Me.spnValue.Properties.MaxValue = New Decimal(New Integer() {60, 0, 0, 0})
        Me.spnValue.Properties.MinValue = New Decimal(New Integer() {48, 0, 0, -2147483648})
        Me.spnValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.spnValue.Size = New System.Drawing.Size(49, 22)
        Me.spnValue.TabIndex = 157
        '
        'rboIncrement
        '
        Me.rboIncrement.Location = New System.Drawing.Point(194, 37)
        Me.rboIncrement.Name = "rboIncrement"
        Me.rboIncrement.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rboIncrement.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rboIncrement.Properties.Appearance.Options.UseBackColor = True
        Me.rboIncrement.Properties.Appearance.Options.UseFont = True
        Me.rboIncrement.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rboIncrement.Properties.Columns = 2
        Me.rboIncrement.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, " Hours"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, " Days")})
        Me.rboIncrement.Properties.ItemsLayout = DevExpress.XtraEditors.RadioGroupItemsLayout.Flow
        Me.rboIncrement.Size = New System.Drawing.Size(148, 34)
        Me.rboIncrement.TabIndex = 158
        '
        'lblMulti
        '
        Me.lblMulti.AutoSize = True
        Me.lblMulti.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMulti.Location = New System.Drawing.Point(33, 41)
        Me.lblMulti.Name = "lblMulti"
        Me.lblMulti.Size = New System.Drawing.Size(61, 16)
        Me.lblMulti.TabIndex = 159
        Me.lblMulti.Text = "Date Add"
        '
        'frmEmergencyFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(402, 158)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblMulti)
        Me.Controls.Add(Me.rboIncrement)
        Me.Controls.Add(Me.spnValue)
        Me.Controls.Add(Me.SimpleButton1)
        Me.Controls.Add(Me.cmdSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IconOptions.Image = CType(resources.GetObject("frmEmergencyFile.IconOptions.Image"), System.Drawing.Image)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmEmergencyFile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Emergency File Settings"
        CType(Me.spnValue.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rboIncrement.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents spnValue As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents rboIncrement As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents lblMulti As Label
End Class
