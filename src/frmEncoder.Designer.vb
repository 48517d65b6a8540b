Partial Class frmEncoder
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TrackBarLabel1 As DevExpress.XtraEditors.Repository.TrackBarLabel = New DevExpress.XtraEditors.Repository.TrackBarLabel()
        Dim TrackBarLabel2 As DevExpress.XtraEditors.Repository.TrackBarLabel = New DevExpress.XtraEditors.Repository.TrackBarLabel()
        Dim TrackBarLabel3 As DevExpress.XtraEditors.Repository.TrackBarLabel = New DevExpress.XtraEditors.Repository.TrackBarLabel()
        Dim TrackBarLabel4 As DevExpress.XtraEditors.Repository.TrackBarLabel = New DevExpress.XtraEditors.Repository.TrackBarLabel()
        Dim TrackBarLabel5 As DevExpress.XtraEditors.Repository.TrackBarLabel = New DevExpress.XtraEditors.Repository.TrackBarLabel()
        Dim TrackBarLabel6 As DevExpress.XtraEditors.Repository.TrackBarLabel = New DevExpress.XtraEditors.Repository.TrackBarLabel()
        Dim TrackBarLabel7 As DevExpress.XtraEditors.Repository.TrackBarLabel = New DevExpress.XtraEditors.Repository.TrackBarLabel()
        Dim TrackBarLabel8 As DevExpress.XtraEditors.Repository.TrackBarLabel = New DevExpress.XtraEditors.Repository.TrackBarLabel()
        Dim TrackBarLabel9 As DevExpress.XtraEditors.Repository.TrackBarLabel = New DevExpress.XtraEditors.Repository.TrackBarLabel()
        Dim TrackBarLabel10 As DevExpress.XtraEditors.Repository.TrackBarLabel = New DevExpress.XtraEditors.Repository.TrackBarLabel()
        Dim TrackBarLabel11 As DevExpress.XtraEditors.Repository.TrackBarLabel = New DevExpress.XtraEditors.Repository.TrackBarLabel()
        Dim ImageListBoxItemImageOptions1 As DevExpress.XtraEditors.Controls.ImageListBoxItemImageOptions = New DevExpress.XtraEditors.Controls.ImageListBoxItemImageOptions()
        Dim ImageListBoxItemImageOptions2 As DevExpress.XtraEditors.Controls.ImageListBoxItemImageOptions = New DevExpress.XtraEditors.Controls.ImageListBoxItemImageOptions()
        Dim ImageListBoxItemImageOptions3 As DevExpress.XtraEditors.Controls.ImageListBoxItemImageOptions = New DevExpress.XtraEditors.Controls.ImageListBoxItemImageOptions()
        Dim ImageListBoxItemImageOptions4 As DevExpress.XtraEditors.Controls.ImageListBoxItemImageOptions = New DevExpress.XtraEditors.Controls.ImageListBoxItemImageOptions()
        Dim ImageListBoxItemImageOptions5 As DevExpress.XtraEditors.Controls.ImageListBoxItemImageOptions = New DevExpress.XtraEditors.Controls.ImageListBoxItemImageOptions()
        Dim ItemTemplateBase1 As DevExpress.XtraEditors.TableLayout.ItemTemplateBase = New DevExpress.XtraEditors.TableLayout.ItemTemplateBase()
        Dim TableColumnDefinition1 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition2 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TemplatedItemElement1 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement2 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TableRowDefinition1 As DevExpress.XtraEditors.TableLayout.TableRowDefinition = New DevExpress.XtraEditors.TableLayout.TableRowDefinition()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEncoder))
        Me.tabPanel = New DevExpress.XtraTab.XtraTabControl()
        Me.tabDetails = New DevExpress.XtraTab.XtraTabPage()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.txtBillboardFile = New DevExpress.XtraEditors.ButtonEdit()
        Me.tabLogging = New DevExpress.XtraTab.XtraTabPage()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.chkLogging = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl22 = New DevExpress.XtraEditors.LabelControl()
        Me.txtLogPath = New DevExpress.XtraEditors.ButtonEdit()
        Me.cmdLogSchedule = New DevExpress.XtraEditors.SimpleButton()
        Me.cboLogAs = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.tabSilence = New DevExpress.XtraTab.XtraTabPage()
        Me.cmdEmailSettings = New DevExpress.XtraEditors.SimpleButton()
        Me.chkEmailSilence = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl25 = New DevExpress.XtraEditors.LabelControl()
        Me.txtSilenceLength = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl14 = New DevExpress.XtraEditors.LabelControl()
        Me.chkOnSilenceUseEmergency = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl15 = New DevExpress.XtraEditors.LabelControl()
        Me.txtEmergencyFile = New DevExpress.XtraEditors.ButtonEdit()
        Me.barSilenceThreshold = New DevExpress.XtraEditors.TrackBarControl()
        Me.tabDSP = New DevExpress.XtraTab.XtraTabPage()
        Me.txtDSPFilename = New DevExpress.XtraEditors.ButtonEdit()
        Me.chkStartWithDSP = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdShowDSP = New DevExpress.XtraEditors.SimpleButton()
        Me.tabAudio = New DevExpress.XtraTab.XtraTabPage()
        Me.lblRight = New DevExpress.XtraEditors.LabelControl()
        Me.lblLeft = New DevExpress.XtraEditors.LabelControl()
        Me.cboRight = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl18 = New DevExpress.XtraEditors.LabelControl()
        Me.cboLeft = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl17 = New DevExpress.XtraEditors.LabelControl()
        Me.cboDevices = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl16 = New DevExpress.XtraEditors.LabelControl()
        Me.cboDeviceType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboCapture = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.txtTitle = New DevExpress.XtraEditors.TextEdit()
        Me.txtWebURL = New DevExpress.XtraEditors.TextEdit()
        Me.txtGenre = New DevExpress.XtraEditors.TextEdit()
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.lstLog = New DevExpress.XtraEditors.ImageListBoxControl()
        Me.pnlFrame = New DevExpress.XtraEditors.PanelControl()
        Me.navFrame = New DevExpress.XtraBars.Navigation.NavigationFrame()
        Me.pageServer = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.LabelControl26 = New DevExpress.XtraEditors.LabelControl()
        Me.txtUsername = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl24 = New DevExpress.XtraEditors.LabelControl()
        Me.cboServerType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl21 = New DevExpress.XtraEditors.LabelControl()
        Me.spnPort = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl23 = New DevExpress.XtraEditors.LabelControl()
        Me.txtSID = New DevExpress.XtraEditors.TextEdit()
        Me.lblMountID = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl20 = New DevExpress.XtraEditors.LabelControl()
        Me.cboChannels = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl19 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.cboEncodeType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboFrequency = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboBitrate = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.txtPassword = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.txtStreamURL = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.txtDescription = New DevExpress.XtraEditors.TextEdit()
        Me.pageStation = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.chkPublic = New DevExpress.XtraEditors.CheckEdit()
        Me.pageBillboard = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.chkDelayMetaData = New DevExpress.XtraEditors.CheckEdit()
        Me.spnDelayMetaData = New DevExpress.XtraEditors.SpinEdit()
        Me.chkNoMeta = New DevExpress.XtraEditors.CheckEdit()
        Me.pageStatistics = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.pnlStats = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl29 = New DevExpress.XtraEditors.LabelControl()
        Me.cboStatServerType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl33 = New DevExpress.XtraEditors.LabelControl()
        Me.txtStatServer = New DevExpress.XtraEditors.TextEdit()
        Me.spnStatPort = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl32 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl30 = New DevExpress.XtraEditors.LabelControl()
        Me.txtStatPassword = New DevExpress.XtraEditors.TextEdit()
        Me.txtStatSID = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl31 = New DevExpress.XtraEditors.LabelControl()
        Me.rdoStats = New DevExpress.XtraEditors.RadioGroup()
        Me.pageOther = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.chkIpCheck = New DevExpress.XtraEditors.CheckEdit()
        Me.chkUseDSP = New DevExpress.XtraEditors.CheckEdit()
        Me.chkStartup = New DevExpress.XtraEditors.CheckEdit()
        Me.SetFormAssistant(New DevExpress.XtraBars.FormAssistant())
        CType(Me.tabPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPanel.SuspendLayout()
        Me.tabDetails.SuspendLayout()
        CType(Me.txtBillboardFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabLogging.SuspendLayout()
        CType(Me.chkLogging.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLogPath.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboLogAs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSilence.SuspendLayout()
        CType(Me.chkEmailSilence.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSilenceLength.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkOnSilenceUseEmergency.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEmergencyFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.barSilenceThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.barSilenceThreshold.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabDSP.SuspendLayout()
        CType(Me.txtDSPFilename.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkStartWithDSP.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAudio.SuspendLayout()
        CType(Me.cboRight.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboLeft.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboDevices.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboDeviceType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboCapture.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTitle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWebURL.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtGenre.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlFrame, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFrame.SuspendLayout()
        CType(Me.navFrame, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.navFrame.SuspendLayout()
        Me.pageServer.SuspendLayout()
        CType(Me.txtUsername.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboServerType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnPort.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSID.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboChannels.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboEncodeType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboFrequency.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboBitrate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStreamURL.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDescription.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageStation.SuspendLayout()
        CType(Me.chkPublic.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageBillboard.SuspendLayout()
        CType(Me.chkDelayMetaData.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnDelayMetaData.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkNoMeta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageStatistics.SuspendLayout()
        CType(Me.pnlStats, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStats.SuspendLayout()
        CType(Me.cboStatServerType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStatServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnStatPort.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStatPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStatSID.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdoStats.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageOther.SuspendLayout()
        CType(Me.chkIpCheck.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUseDSP.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkStartup.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabPanel
        '
        Me.tabPanel.Appearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabPanel.Appearance.Options.UseFont = True
        Me.tabPanel.AppearancePage.Header.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabPanel.AppearancePage.Header.Options.UseFont = True
        Me.tabPanel.Location = New System.Drawing.Point(886, 30)
        Me.tabPanel.Name = "tabPanel"
        Me.tabPanel.SelectedTabPage = Me.tabDetails
        Me.tabPanel.Size = New System.Drawing.Size(539, 373)
        Me.tabPanel.TabIndex = 0
        Me.tabPanel.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tabDetails, Me.tabLogging, Me.tabSilence, Me.tabDSP, Me.tabAudio})
        Me.tabPanel.Visible = False
        '
        'tabDetails
        '
        Me.tabDetails.Controls.Add(Me.LabelControl9)
        Me.tabDetails.Controls.Add(Me.txtBillboardFile)
        Me.tabDetails.Name = "tabDetails"
        Me.tabDetails.Size = New System.Drawing.Size(537, 346)
        Me.tabDetails.Text = "Details"
        '
        'LabelControl9
        '
        Me.LabelControl9.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl9.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl9.Appearance.Options.UseBackColor = True
        Me.LabelControl9.Appearance.Options.UseFont = True
        Me.LabelControl9.Location = New System.Drawing.Point(34, 277)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(72, 15)
        Me.LabelControl9.TabIndex = 83
        Me.LabelControl9.Text = "Billboard File"
        '
        'txtBillboardFile
        '
        Me.txtBillboardFile.Location = New System.Drawing.Point(112, 274)
        Me.txtBillboardFile.Name = "txtBillboardFile"
        Me.txtBillboardFile.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBillboardFile.Properties.Appearance.Options.UseFont = True
        Me.txtBillboardFile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtBillboardFile.Size = New System.Drawing.Size(394, 22)
        Me.txtBillboardFile.TabIndex = 74
        '
        'tabLogging
        '
        Me.tabLogging.Controls.Add(Me.LabelControl12)
        Me.tabLogging.Controls.Add(Me.LabelControl11)
        Me.tabLogging.Controls.Add(Me.chkLogging)
        Me.tabLogging.Controls.Add(Me.LabelControl22)
        Me.tabLogging.Controls.Add(Me.txtLogPath)
        Me.tabLogging.Controls.Add(Me.cmdLogSchedule)
        Me.tabLogging.Controls.Add(Me.cboLogAs)
        Me.tabLogging.Name = "tabLogging"
        Me.tabLogging.Size = New System.Drawing.Size(537, 346)
        Me.tabLogging.Text = "Logging"
        '
        'LabelControl12
        '
        Me.LabelControl12.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl12.Appearance.Options.UseFont = True
        Me.LabelControl12.Location = New System.Drawing.Point(27, 99)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(49, 15)
        Me.LabelControl12.TabIndex = 86
        Me.LabelControl12.Text = "Log Path"
        '
        'LabelControl11
        '
        Me.LabelControl11.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl11.Appearance.Options.UseFont = True
        Me.LabelControl11.Location = New System.Drawing.Point(27, 39)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(52, 15)
        Me.LabelControl11.TabIndex = 85
        Me.LabelControl11.Text = "Schedule"
        '
        'chkLogging
        '
        Me.chkLogging.Location = New System.Drawing.Point(106, 126)
        Me.chkLogging.Name = "chkLogging"
        Me.chkLogging.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLogging.Properties.Appearance.Options.UseFont = True
        Me.chkLogging.Properties.Caption = "Log Casting"
        Me.chkLogging.Size = New System.Drawing.Size(100, 19)
        Me.chkLogging.TabIndex = 84
        '
        'LabelControl22
        '
        Me.LabelControl22.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl22.Appearance.Options.UseFont = True
        Me.LabelControl22.Location = New System.Drawing.Point(27, 69)
        Me.LabelControl22.Name = "LabelControl22"
        Me.LabelControl22.Size = New System.Drawing.Size(38, 15)
        Me.LabelControl22.TabIndex = 87
        Me.LabelControl22.Text = "Log As"
        '
        'txtLogPath
        '
        Me.txtLogPath.Location = New System.Drawing.Point(106, 96)
        Me.txtLogPath.Name = "txtLogPath"
        Me.txtLogPath.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogPath.Properties.Appearance.Options.UseFont = True
        Me.txtLogPath.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtLogPath.Size = New System.Drawing.Size(395, 22)
        Me.txtLogPath.TabIndex = 83
        '
        'cmdLogSchedule
        '
        Me.cmdLogSchedule.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLogSchedule.Appearance.Options.UseFont = True
        Me.cmdLogSchedule.Location = New System.Drawing.Point(106, 33)
        Me.cmdLogSchedule.Name = "cmdLogSchedule"
        Me.cmdLogSchedule.Size = New System.Drawing.Size(100, 26)
        Me.cmdLogSchedule.TabIndex = 81
        Me.cmdLogSchedule.Text = "S&chedule"
        '
        'cboLogAs
        '
        Me.cboLogAs.Location = New System.Drawing.Point(106, 66)
        Me.cboLogAs.Name = "cboLogAs"
        Me.cboLogAs.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLogAs.Properties.Appearance.Options.UseFont = True
        Me.cboLogAs.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboLogAs.Properties.Items.AddRange(New Object() {"MP3", "AAC", "OGG", "OPUS", "WAV"})
        Me.cboLogAs.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboLogAs.Size = New System.Drawing.Size(100, 22)
        Me.cboLogAs.TabIndex = 82
        '
        'tabSilence
        '
        Me.tabSilence.Controls.Add(Me.cmdEmailSettings)
        Me.tabSilence.Controls.Add(Me.chkEmailSilence)
        Me.tabSilence.Controls.Add(Me.LabelControl25)
        Me.tabSilence.Controls.Add(Me.txtSilenceLength)
        Me.tabSilence.Controls.Add(Me.LabelControl13)
        Me.tabSilence.Controls.Add(Me.LabelControl14)
        Me.tabSilence.Controls.Add(Me.chkOnSilenceUseEmergency)
        Me.tabSilence.Controls.Add(Me.LabelControl15)
        Me.tabSilence.Controls.Add(Me.txtEmergencyFile)
        Me.tabSilence.Controls.Add(Me.barSilenceThreshold)
        Me.tabSilence.Name = "tabSilence"
        Me.tabSilence.Size = New System.Drawing.Size(537, 346)
        Me.tabSilence.Text = "Silence and Emergency Audio"
        '
        'cmdEmailSettings
        '
        Me.cmdEmailSettings.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEmailSettings.Appearance.Options.UseFont = True
        Me.cmdEmailSettings.Location = New System.Drawing.Point(106, 200)
        Me.cmdEmailSettings.Name = "cmdEmailSettings"
        Me.cmdEmailSettings.Size = New System.Drawing.Size(100, 26)
        Me.cmdEmailSettings.TabIndex = 99
        Me.cmdEmailSettings.Text = "&Email Settings"
        '
        'chkEmailSilence
        '
        Me.chkEmailSilence.Location = New System.Drawing.Point(106, 173)
        Me.chkEmailSilence.Name = "chkEmailSilence"
        Me.chkEmailSilence.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEmailSilence.Properties.Appearance.Options.UseFont = True
        Me.chkEmailSilence.Properties.Caption = "Send Email on silence (Takes effect during casting)"
        Me.chkEmailSilence.Size = New System.Drawing.Size(395, 19)
        Me.chkEmailSilence.TabIndex = 98
        '
        'LabelControl25
        '
        Me.LabelControl25.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl25.Appearance.Options.UseFont = True
        Me.LabelControl25.Location = New System.Drawing.Point(212, 89)
        Me.LabelControl25.Name = "LabelControl25"
        Me.LabelControl25.Size = New System.Drawing.Size(49, 15)
        Me.LabelControl25.TabIndex = 97
        Me.LabelControl25.Text = "Seconds"
        '
        'txtSilenceLength
        '
        Me.txtSilenceLength.EditValue = New Decimal(New Integer() {5, 0, 0, 0})
        Me.txtSilenceLength.Location = New System.Drawing.Point(106, 86)
        Me.txtSilenceLength.Name = "txtSilenceLength"
        Me.txtSilenceLength.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSilenceLength.Properties.Appearance.Options.UseFont = True
        Me.txtSilenceLength.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.txtSilenceLength.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.txtSilenceLength.Properties.IsFloatValue = False
        Me.txtSilenceLength.Properties.Mask.EditMask = "d"
        Me.txtSilenceLength.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtSilenceLength.Properties.MaxValue = New Decimal(New Integer() {60, 0, 0, 0})
        Me.txtSilenceLength.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtSilenceLength.Size = New System.Drawing.Size(100, 22)
        Me.txtSilenceLength.TabIndex = 90
        '
        'LabelControl13
        '
        Me.LabelControl13.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl13.Appearance.Options.UseFont = True
        Me.LabelControl13.Location = New System.Drawing.Point(27, 33)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(70, 15)
        Me.LabelControl13.TabIndex = 93
        Me.LabelControl13.Text = "Threshold %"
        '
        'LabelControl14
        '
        Me.LabelControl14.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl14.Appearance.Options.UseFont = True
        Me.LabelControl14.Location = New System.Drawing.Point(27, 89)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(38, 15)
        Me.LabelControl14.TabIndex = 94
        Me.LabelControl14.Text = "Length"
        '
        'chkOnSilenceUseEmergency
        '
        Me.chkOnSilenceUseEmergency.Location = New System.Drawing.Point(106, 146)
        Me.chkOnSilenceUseEmergency.Name = "chkOnSilenceUseEmergency"
        Me.chkOnSilenceUseEmergency.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnSilenceUseEmergency.Properties.Appearance.Options.UseFont = True
        Me.chkOnSilenceUseEmergency.Properties.Caption = "Play this audio on silence (Takes effect during casting)"
        Me.chkOnSilenceUseEmergency.Size = New System.Drawing.Size(395, 19)
        Me.chkOnSilenceUseEmergency.TabIndex = 92
        '
        'LabelControl15
        '
        Me.LabelControl15.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl15.Appearance.Options.UseFont = True
        Me.LabelControl15.Location = New System.Drawing.Point(27, 120)
        Me.LabelControl15.Name = "LabelControl15"
        Me.LabelControl15.Size = New System.Drawing.Size(59, 15)
        Me.LabelControl15.TabIndex = 95
        Me.LabelControl15.Text = "File to Play"
        '
        'txtEmergencyFile
        '
        Me.txtEmergencyFile.Location = New System.Drawing.Point(106, 116)
        Me.txtEmergencyFile.Name = "txtEmergencyFile"
        Me.txtEmergencyFile.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmergencyFile.Properties.Appearance.Options.UseFont = True
        Me.txtEmergencyFile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtEmergencyFile.Size = New System.Drawing.Size(395, 22)
        Me.txtEmergencyFile.TabIndex = 91
        '
        'barSilenceThreshold
        '
        Me.barSilenceThreshold.AllowHtmlTextInToolTip = DevExpress.Utils.DefaultBoolean.[True]
        Me.barSilenceThreshold.EditValue = Nothing
        Me.barSilenceThreshold.Location = New System.Drawing.Point(106, 31)
        Me.barSilenceThreshold.Name = "barSilenceThreshold"
        Me.barSilenceThreshold.Properties.DistanceFromTickToLabel = 10
        Me.barSilenceThreshold.Properties.LabelAppearance.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barSilenceThreshold.Properties.LabelAppearance.Options.UseFont = True
        Me.barSilenceThreshold.Properties.LabelAppearance.Options.UseTextOptions = True
        Me.barSilenceThreshold.Properties.LabelAppearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TrackBarLabel1.Label = "0"
        TrackBarLabel2.Label = "10"
        TrackBarLabel2.Value = 10
        TrackBarLabel3.Label = "20"
        TrackBarLabel3.Value = 20
        TrackBarLabel4.Label = "30"
        TrackBarLabel4.Value = 30
        TrackBarLabel5.Label = "40"
        TrackBarLabel5.Value = 40
        TrackBarLabel6.Label = "50"
        TrackBarLabel6.Value = 50
        TrackBarLabel7.Label = "60"
        TrackBarLabel7.Value = 60
        TrackBarLabel8.Label = "70"
        TrackBarLabel8.Value = 70
        TrackBarLabel9.Label = "80"
        TrackBarLabel9.Value = 80
        TrackBarLabel10.Label = "90"
        TrackBarLabel10.Value = 90
        TrackBarLabel11.Label = "100"
        TrackBarLabel11.Value = 100
        Me.barSilenceThreshold.Properties.Labels.AddRange(New DevExpress.XtraEditors.Repository.TrackBarLabel() {TrackBarLabel1, TrackBarLabel2, TrackBarLabel3, TrackBarLabel4, TrackBarLabel5, TrackBarLabel6, TrackBarLabel7, TrackBarLabel8, TrackBarLabel9, TrackBarLabel10, TrackBarLabel11})
        Me.barSilenceThreshold.Properties.Maximum = 100
        Me.barSilenceThreshold.Properties.ShowLabels = True
        Me.barSilenceThreshold.Properties.ShowValueToolTip = True
        Me.barSilenceThreshold.Properties.TickFrequency = 10
        Me.barSilenceThreshold.Properties.TickStyle = System.Windows.Forms.TickStyle.None
        Me.barSilenceThreshold.Size = New System.Drawing.Size(395, 82)
        Me.barSilenceThreshold.TabIndex = 96
        '
        'tabDSP
        '
        Me.tabDSP.Controls.Add(Me.txtDSPFilename)
        Me.tabDSP.Controls.Add(Me.chkStartWithDSP)
        Me.tabDSP.Controls.Add(Me.LabelControl10)
        Me.tabDSP.Controls.Add(Me.cmdShowDSP)
        Me.tabDSP.Name = "tabDSP"
        Me.tabDSP.Size = New System.Drawing.Size(537, 346)
        Me.tabDSP.Text = "DSP"
        '
        'txtDSPFilename
        '
        Me.txtDSPFilename.Location = New System.Drawing.Point(106, 36)
        Me.txtDSPFilename.Name = "txtDSPFilename"
        Me.txtDSPFilename.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDSPFilename.Properties.Appearance.Options.UseFont = True
        Me.txtDSPFilename.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtDSPFilename.Size = New System.Drawing.Size(395, 22)
        Me.txtDSPFilename.TabIndex = 72
        '
        'chkStartWithDSP
        '
        Me.chkStartWithDSP.Location = New System.Drawing.Point(106, 68)
        Me.chkStartWithDSP.Name = "chkStartWithDSP"
        Me.chkStartWithDSP.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStartWithDSP.Properties.Appearance.Options.UseFont = True
        Me.chkStartWithDSP.Properties.Caption = "Use DSP"
        Me.chkStartWithDSP.Size = New System.Drawing.Size(289, 19)
        Me.chkStartWithDSP.TabIndex = 73
        '
        'LabelControl10
        '
        Me.LabelControl10.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl10.Appearance.Options.UseFont = True
        Me.LabelControl10.Location = New System.Drawing.Point(37, 39)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(63, 15)
        Me.LabelControl10.TabIndex = 75
        Me.LabelControl10.Text = "DSP Plugin"
        '
        'cmdShowDSP
        '
        Me.cmdShowDSP.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowDSP.Appearance.Options.UseFont = True
        Me.cmdShowDSP.Enabled = False
        Me.cmdShowDSP.Location = New System.Drawing.Point(401, 66)
        Me.cmdShowDSP.Name = "cmdShowDSP"
        Me.cmdShowDSP.Size = New System.Drawing.Size(100, 26)
        Me.cmdShowDSP.TabIndex = 74
        Me.cmdShowDSP.Text = "Show &DSP"
        '
        'tabAudio
        '
        Me.tabAudio.Controls.Add(Me.lblRight)
        Me.tabAudio.Controls.Add(Me.lblLeft)
        Me.tabAudio.Controls.Add(Me.cboRight)
        Me.tabAudio.Controls.Add(Me.LabelControl18)
        Me.tabAudio.Controls.Add(Me.cboLeft)
        Me.tabAudio.Controls.Add(Me.LabelControl17)
        Me.tabAudio.Controls.Add(Me.cboDevices)
        Me.tabAudio.Controls.Add(Me.LabelControl16)
        Me.tabAudio.Controls.Add(Me.cboDeviceType)
        Me.tabAudio.Controls.Add(Me.cboCapture)
        Me.tabAudio.Name = "tabAudio"
        Me.tabAudio.Size = New System.Drawing.Size(537, 346)
        Me.tabAudio.Text = "Audio Devices"
        '
        'lblRight
        '
        Me.lblRight.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRight.Appearance.Options.UseFont = True
        Me.lblRight.Location = New System.Drawing.Point(25, 159)
        Me.lblRight.Name = "lblRight"
        Me.lblRight.Size = New System.Drawing.Size(79, 15)
        Me.lblRight.TabIndex = 103
        Me.lblRight.Text = "Right Channel"
        '
        'lblLeft
        '
        Me.lblLeft.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLeft.Appearance.Options.UseFont = True
        Me.lblLeft.Location = New System.Drawing.Point(26, 129)
        Me.lblLeft.Name = "lblLeft"
        Me.lblLeft.Size = New System.Drawing.Size(70, 15)
        Me.lblLeft.TabIndex = 102
        Me.lblLeft.Text = "Left Channel"
        '
        'cboRight
        '
        Me.cboRight.Location = New System.Drawing.Point(116, 156)
        Me.cboRight.Name = "cboRight"
        Me.cboRight.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboRight.Properties.Appearance.Options.UseFont = True
        Me.cboRight.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboRight.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboRight.Size = New System.Drawing.Size(386, 22)
        Me.cboRight.TabIndex = 98
        '
        'LabelControl18
        '
        Me.LabelControl18.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl18.Appearance.Options.UseFont = True
        Me.LabelControl18.Location = New System.Drawing.Point(26, 39)
        Me.LabelControl18.Name = "LabelControl18"
        Me.LabelControl18.Size = New System.Drawing.Size(44, 15)
        Me.LabelControl18.TabIndex = 101
        Me.LabelControl18.Text = "Capture"
        '
        'cboLeft
        '
        Me.cboLeft.Location = New System.Drawing.Point(116, 126)
        Me.cboLeft.Name = "cboLeft"
        Me.cboLeft.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLeft.Properties.Appearance.Options.UseFont = True
        Me.cboLeft.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboLeft.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboLeft.Size = New System.Drawing.Size(386, 22)
        Me.cboLeft.TabIndex = 97
        '
        'LabelControl17
        '
        Me.LabelControl17.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl17.Appearance.Options.UseFont = True
        Me.LabelControl17.Location = New System.Drawing.Point(26, 99)
        Me.LabelControl17.Name = "LabelControl17"
        Me.LabelControl17.Size = New System.Drawing.Size(44, 15)
        Me.LabelControl17.TabIndex = 100
        Me.LabelControl17.Text = "Devices"
        '
        'cboDevices
        '
        Me.cboDevices.Location = New System.Drawing.Point(116, 96)
        Me.cboDevices.Name = "cboDevices"
        Me.cboDevices.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDevices.Properties.Appearance.Options.UseFont = True
        Me.cboDevices.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboDevices.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboDevices.Size = New System.Drawing.Size(386, 22)
        Me.cboDevices.TabIndex = 96
        '
        'LabelControl16
        '
        Me.LabelControl16.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl16.Appearance.Options.UseFont = True
        Me.LabelControl16.Location = New System.Drawing.Point(26, 69)
        Me.LabelControl16.Name = "LabelControl16"
        Me.LabelControl16.Size = New System.Drawing.Size(60, 15)
        Me.LabelControl16.TabIndex = 99
        Me.LabelControl16.Text = "Audio Type"
        '
        'cboDeviceType
        '
        Me.cboDeviceType.Location = New System.Drawing.Point(116, 66)
        Me.cboDeviceType.Name = "cboDeviceType"
        Me.cboDeviceType.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDeviceType.Properties.Appearance.Options.UseFont = True
        Me.cboDeviceType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboDeviceType.Properties.Items.AddRange(New Object() {"Direct Sound", "WASAPI", "ASIO"})
        Me.cboDeviceType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboDeviceType.Size = New System.Drawing.Size(386, 22)
        Me.cboDeviceType.TabIndex = 95
        '
        'cboCapture
        '
        Me.cboCapture.Location = New System.Drawing.Point(116, 36)
        Me.cboCapture.Name = "cboCapture"
        Me.cboCapture.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCapture.Properties.Appearance.Options.UseFont = True
        Me.cboCapture.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboCapture.Properties.Items.AddRange(New Object() {"Input", "Output"})
        Me.cboCapture.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboCapture.Size = New System.Drawing.Size(386, 22)
        Me.cboCapture.TabIndex = 94
        '
        'LabelControl5
        '
        Me.LabelControl5.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl5.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl5.Appearance.Options.UseBackColor = True
        Me.LabelControl5.Appearance.Options.UseFont = True
        Me.LabelControl5.Location = New System.Drawing.Point(34, 134)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(34, 15)
        Me.LabelControl5.TabIndex = 79
        Me.LabelControl5.Text = "Genre"
        '
        'LabelControl4
        '
        Me.LabelControl4.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl4.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl4.Appearance.Options.UseBackColor = True
        Me.LabelControl4.Appearance.Options.UseFont = True
        Me.LabelControl4.Location = New System.Drawing.Point(34, 85)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(53, 15)
        Me.LabelControl4.TabIndex = 78
        Me.LabelControl4.Text = "Web URL"
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl3.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl3.Appearance.Options.UseBackColor = True
        Me.LabelControl3.Appearance.Options.UseFont = True
        Me.LabelControl3.Location = New System.Drawing.Point(34, 36)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(23, 15)
        Me.LabelControl3.TabIndex = 77
        Me.LabelControl3.Text = "Title"
        '
        'txtTitle
        '
        Me.txtTitle.EditValue = ""
        Me.txtTitle.Location = New System.Drawing.Point(34, 57)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTitle.Properties.Appearance.Options.UseFont = True
        Me.txtTitle.Size = New System.Drawing.Size(487, 22)
        Me.txtTitle.TabIndex = 0
        '
        'txtWebURL
        '
        Me.txtWebURL.EditValue = ""
        Me.txtWebURL.Location = New System.Drawing.Point(34, 106)
        Me.txtWebURL.Name = "txtWebURL"
        Me.txtWebURL.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWebURL.Properties.Appearance.Options.UseFont = True
        Me.txtWebURL.Size = New System.Drawing.Size(487, 22)
        Me.txtWebURL.TabIndex = 1
        '
        'txtGenre
        '
        Me.txtGenre.EditValue = ""
        Me.txtGenre.Location = New System.Drawing.Point(34, 155)
        Me.txtGenre.Name = "txtGenre"
        Me.txtGenre.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGenre.Properties.Appearance.Options.UseFont = True
        Me.txtGenre.Size = New System.Drawing.Size(487, 22)
        Me.txtGenre.TabIndex = 2
        '
        'cmdSave
        '
        Me.cmdSave.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.Appearance.Options.UseFont = True
        Me.cmdSave.Location = New System.Drawing.Point(672, 422)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(138, 32)
        Me.cmdSave.TabIndex = 0
        Me.cmdSave.Text = "&Save"
        '
        'cmdCancel
        '
        Me.cmdCancel.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Appearance.Options.UseFont = True
        Me.cmdCancel.Location = New System.Drawing.Point(24, 422)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(138, 32)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'lstLog
        '
        Me.lstLog.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.lstLog.Appearance.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLog.Appearance.Options.UseBackColor = True
        Me.lstLog.Appearance.Options.UseFont = True
        Me.lstLog.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLog.ItemHeight = 60
        ImageListBoxItemImageOptions1.Image = AudioResources.ImageResources.DataStorage
        ImageListBoxItemImageOptions2.Image = AudioResources.ImageResources.Radio
        ImageListBoxItemImageOptions3.Image = AudioResources.ImageResources.NetLink
        ImageListBoxItemImageOptions4.Image = AudioResources.ImageResources.ic_chart
        ImageListBoxItemImageOptions5.Image = AudioResources.ImageResources.RunCogs
        Me.lstLog.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageListBoxItem() {New DevExpress.XtraEditors.Controls.ImageListBoxItem(Nothing, "Server Details", ImageListBoxItemImageOptions1, Nothing), New DevExpress.XtraEditors.Controls.ImageListBoxItem(Nothing, "Station Details", ImageListBoxItemImageOptions2, Nothing), New DevExpress.XtraEditors.Controls.ImageListBoxItem(Nothing, "Meta / Billboard Data", ImageListBoxItemImageOptions3, Nothing), New DevExpress.XtraEditors.Controls.ImageListBoxItem(Nothing, "Statistics", ImageListBoxItemImageOptions4, Nothing), New DevExpress.XtraEditors.Controls.ImageListBoxItem(Nothing, "Other", ImageListBoxItemImageOptions5, Nothing)})
        Me.lstLog.Location = New System.Drawing.Point(24, 32)
        Me.lstLog.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.lstLog.Name = "lstLog"
        Me.lstLog.ShowFocusRect = False
        Me.lstLog.Size = New System.Drawing.Size(215, 373)
        Me.lstLog.TabIndex = 8
        TableColumnDefinition1.Length.Type = DevExpress.XtraEditors.TableLayout.TableDefinitionLengthType.Pixel
        TableColumnDefinition1.Length.Value = 58.0R
        TableColumnDefinition2.Length.Value = 273.0R
        ItemTemplateBase1.Columns.Add(TableColumnDefinition1)
        ItemTemplateBase1.Columns.Add(TableColumnDefinition2)
        TemplatedItemElement1.FieldName = "ImageMember"
        TemplatedItemElement1.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement1.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        TemplatedItemElement1.Text = "ImageMember"
        TemplatedItemElement1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement2.Appearance.Normal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TemplatedItemElement2.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement2.ColumnIndex = 1
        TemplatedItemElement2.FieldName = "DisplayMember"
        TemplatedItemElement2.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement2.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomOutside
        TemplatedItemElement2.Text = "DisplayMember"
        TemplatedItemElement2.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        ItemTemplateBase1.Elements.Add(TemplatedItemElement1)
        ItemTemplateBase1.Elements.Add(TemplatedItemElement2)
        ItemTemplateBase1.Name = "template1"
        TableRowDefinition1.Length.Type = DevExpress.XtraEditors.TableLayout.TableDefinitionLengthType.Pixel
        TableRowDefinition1.Length.Value = 55.0R
        ItemTemplateBase1.Rows.Add(TableRowDefinition1)
        Me.lstLog.Templates.Add(ItemTemplateBase1)
        '
        'pnlFrame
        '
        Me.pnlFrame.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.pnlFrame.Appearance.Options.UseBackColor = True
        Me.pnlFrame.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.pnlFrame.Controls.Add(Me.navFrame)
        Me.pnlFrame.Location = New System.Drawing.Point(249, 32)
        Me.pnlFrame.Name = "pnlFrame"
        Me.pnlFrame.Size = New System.Drawing.Size(563, 373)
        Me.pnlFrame.TabIndex = 9
        '
        'navFrame
        '
        Me.navFrame.AllowTransitionAnimation = DevExpress.Utils.DefaultBoolean.[False]
        Me.navFrame.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.navFrame.Appearance.BorderColor = System.Drawing.Color.Silver
        Me.navFrame.Appearance.Options.UseBackColor = True
        Me.navFrame.Appearance.Options.UseBorderColor = True
        Me.navFrame.Controls.Add(Me.pageServer)
        Me.navFrame.Controls.Add(Me.pageStation)
        Me.navFrame.Controls.Add(Me.pageBillboard)
        Me.navFrame.Controls.Add(Me.pageStatistics)
        Me.navFrame.Controls.Add(Me.pageOther)
        Me.navFrame.Dock = System.Windows.Forms.DockStyle.Fill
        Me.navFrame.Location = New System.Drawing.Point(2, 2)
        Me.navFrame.Name = "navFrame"
        Me.navFrame.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {Me.pageServer, Me.pageStation, Me.pageBillboard, Me.pageStatistics, Me.pageOther})
        Me.navFrame.SelectedPage = Me.pageServer
        Me.navFrame.Size = New System.Drawing.Size(559, 369)
        Me.navFrame.TabIndex = 7
        Me.navFrame.Text = "Settings"
        Me.navFrame.TransitionAnimationProperties.FrameCount = 0
        Me.navFrame.TransitionAnimationProperties.FrameInterval = 0
        Me.navFrame.TransitionType = DevExpress.Utils.Animation.Transitions.Fade
        '
        'pageServer
        '
        Me.pageServer.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.pageServer.Appearance.Options.UseBackColor = True
        Me.pageServer.Caption = "pageServer"
        Me.pageServer.Controls.Add(Me.LabelControl26)
        Me.pageServer.Controls.Add(Me.txtUsername)
        Me.pageServer.Controls.Add(Me.LabelControl24)
        Me.pageServer.Controls.Add(Me.cboServerType)
        Me.pageServer.Controls.Add(Me.LabelControl21)
        Me.pageServer.Controls.Add(Me.spnPort)
        Me.pageServer.Controls.Add(Me.LabelControl23)
        Me.pageServer.Controls.Add(Me.txtSID)
        Me.pageServer.Controls.Add(Me.lblMountID)
        Me.pageServer.Controls.Add(Me.LabelControl20)
        Me.pageServer.Controls.Add(Me.cboChannels)
        Me.pageServer.Controls.Add(Me.LabelControl7)
        Me.pageServer.Controls.Add(Me.LabelControl19)
        Me.pageServer.Controls.Add(Me.LabelControl6)
        Me.pageServer.Controls.Add(Me.cboEncodeType)
        Me.pageServer.Controls.Add(Me.cboFrequency)
        Me.pageServer.Controls.Add(Me.cboBitrate)
        Me.pageServer.Controls.Add(Me.txtPassword)
        Me.pageServer.Controls.Add(Me.LabelControl8)
        Me.pageServer.Controls.Add(Me.LabelControl2)
        Me.pageServer.Controls.Add(Me.txtStreamURL)
        Me.pageServer.Controls.Add(Me.LabelControl1)
        Me.pageServer.Controls.Add(Me.txtDescription)
        Me.pageServer.Name = "pageServer"
        Me.pageServer.Size = New System.Drawing.Size(559, 369)
        '
        'LabelControl26
        '
        Me.LabelControl26.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl26.Appearance.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl26.Appearance.ForeColor = System.Drawing.Color.Gray
        Me.LabelControl26.Appearance.Options.UseBackColor = True
        Me.LabelControl26.Appearance.Options.UseFont = True
        Me.LabelControl26.Appearance.Options.UseForeColor = True
        Me.LabelControl26.Appearance.Options.UseTextOptions = True
        Me.LabelControl26.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl26.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.LabelControl26.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.LabelControl26.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl26.Location = New System.Drawing.Point(99, 185)
        Me.LabelControl26.Name = "LabelControl26"
        Me.LabelControl26.Size = New System.Drawing.Size(185, 13)
        Me.LabelControl26.TabIndex = 159
        Me.LabelControl26.Text = "Optional"
        '
        'txtUsername
        '
        Me.txtUsername.EditValue = ""
        Me.txtUsername.Location = New System.Drawing.Point(34, 204)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUsername.Properties.Appearance.Options.UseFont = True
        Me.txtUsername.Size = New System.Drawing.Size(250, 22)
        Me.txtUsername.TabIndex = 5
        '
        'LabelControl24
        '
        Me.LabelControl24.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl24.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl24.Appearance.Options.UseBackColor = True
        Me.LabelControl24.Appearance.Options.UseFont = True
        Me.LabelControl24.Location = New System.Drawing.Point(34, 183)
        Me.LabelControl24.Name = "LabelControl24"
        Me.LabelControl24.Size = New System.Drawing.Size(59, 15)
        Me.LabelControl24.TabIndex = 109
        Me.LabelControl24.Text = "Username"
        '
        'cboServerType
        '
        Me.cboServerType.Location = New System.Drawing.Point(34, 106)
        Me.cboServerType.Name = "cboServerType"
        Me.cboServerType.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboServerType.Properties.Appearance.Options.UseFont = True
        Me.cboServerType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboServerType.Properties.Items.AddRange(New Object() {"ShoutCast 1", "ShoutCast 2", "IceCast 1 & 2"})
        Me.cboServerType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboServerType.Size = New System.Drawing.Size(250, 22)
        Me.cboServerType.TabIndex = 1
        '
        'LabelControl21
        '
        Me.LabelControl21.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl21.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl21.Appearance.Options.UseBackColor = True
        Me.LabelControl21.Appearance.Options.UseFont = True
        Me.LabelControl21.Location = New System.Drawing.Point(34, 85)
        Me.LabelControl21.Name = "LabelControl21"
        Me.LabelControl21.Size = New System.Drawing.Size(64, 15)
        Me.LabelControl21.TabIndex = 107
        Me.LabelControl21.Text = "Server Type"
        '
        'spnPort
        '
        Me.spnPort.EditValue = New Decimal(New Integer() {8000, 0, 0, 0})
        Me.spnPort.Location = New System.Drawing.Point(302, 155)
        Me.spnPort.Name = "spnPort"
        Me.spnPort.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spnPort.Properties.Appearance.Options.UseFont = True
        Me.spnPort.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spnPort.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.spnPort.Properties.IsFloatValue = False
        Me.spnPort.Properties.Mask.EditMask = "d"
        Me.spnPort.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spnPort.Properties.MaxValue = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.spnPort.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnPort.Size = New System.Drawing.Size(76, 22)
        Me.spnPort.TabIndex = 3
        '
        'LabelControl23
        '
        Me.LabelControl23.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl23.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl23.Appearance.Options.UseBackColor = True
        Me.LabelControl23.Appearance.Options.UseFont = True
        Me.LabelControl23.Location = New System.Drawing.Point(302, 134)
        Me.LabelControl23.Name = "LabelControl23"
        Me.LabelControl23.Size = New System.Drawing.Size(23, 15)
        Me.LabelControl23.TabIndex = 105
        Me.LabelControl23.Text = "Port"
        '
        'txtSID
        '
        Me.txtSID.EditValue = ""
        Me.txtSID.Location = New System.Drawing.Point(395, 155)
        Me.txtSID.Name = "txtSID"
        Me.txtSID.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSID.Properties.Appearance.Options.UseFont = True
        Me.txtSID.Size = New System.Drawing.Size(126, 22)
        Me.txtSID.TabIndex = 4
        '
        'lblMountID
        '
        Me.lblMountID.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblMountID.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMountID.Appearance.Options.UseBackColor = True
        Me.lblMountID.Appearance.Options.UseFont = True
        Me.lblMountID.Location = New System.Drawing.Point(395, 134)
        Me.lblMountID.Name = "lblMountID"
        Me.lblMountID.Size = New System.Drawing.Size(94, 15)
        Me.lblMountID.TabIndex = 104
        Me.lblMountID.Text = "SID / Mount Point"
        '
        'LabelControl20
        '
        Me.LabelControl20.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl20.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl20.Appearance.Options.UseBackColor = True
        Me.LabelControl20.Appearance.Options.UseFont = True
        Me.LabelControl20.Location = New System.Drawing.Point(302, 232)
        Me.LabelControl20.Name = "LabelControl20"
        Me.LabelControl20.Size = New System.Drawing.Size(54, 15)
        Me.LabelControl20.TabIndex = 100
        Me.LabelControl20.Text = "Channels"
        '
        'cboChannels
        '
        Me.cboChannels.Location = New System.Drawing.Point(302, 253)
        Me.cboChannels.Name = "cboChannels"
        Me.cboChannels.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboChannels.Properties.Appearance.Options.UseFont = True
        Me.cboChannels.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboChannels.Properties.Items.AddRange(New Object() {"Mono", "Stereo"})
        Me.cboChannels.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboChannels.Size = New System.Drawing.Size(116, 22)
        Me.cboChannels.TabIndex = 9
        '
        'LabelControl7
        '
        Me.LabelControl7.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl7.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl7.Appearance.Options.UseBackColor = True
        Me.LabelControl7.Appearance.Options.UseFont = True
        Me.LabelControl7.Location = New System.Drawing.Point(34, 281)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(71, 15)
        Me.LabelControl7.TabIndex = 96
        Me.LabelControl7.Text = "Encode Type"
        '
        'LabelControl19
        '
        Me.LabelControl19.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl19.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl19.Appearance.Options.UseBackColor = True
        Me.LabelControl19.Appearance.Options.UseFont = True
        Me.LabelControl19.Location = New System.Drawing.Point(168, 232)
        Me.LabelControl19.Name = "LabelControl19"
        Me.LabelControl19.Size = New System.Drawing.Size(72, 15)
        Me.LabelControl19.TabIndex = 98
        Me.LabelControl19.Text = "Sample Rate"
        '
        'LabelControl6
        '
        Me.LabelControl6.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl6.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl6.Appearance.Options.UseBackColor = True
        Me.LabelControl6.Appearance.Options.UseFont = True
        Me.LabelControl6.Location = New System.Drawing.Point(34, 36)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(63, 15)
        Me.LabelControl6.TabIndex = 95
        Me.LabelControl6.Text = "Description"
        '
        'cboEncodeType
        '
        Me.cboEncodeType.Location = New System.Drawing.Point(34, 302)
        Me.cboEncodeType.Name = "cboEncodeType"
        Me.cboEncodeType.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboEncodeType.Properties.Appearance.Options.UseFont = True
        Me.cboEncodeType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboEncodeType.Properties.Items.AddRange(New Object() {"MP3", "AAC", "AAC+", "OGG", "OPUS"})
        Me.cboEncodeType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboEncodeType.Size = New System.Drawing.Size(116, 22)
        Me.cboEncodeType.TabIndex = 10
        '
        'cboFrequency
        '
        Me.cboFrequency.Location = New System.Drawing.Point(168, 253)
        Me.cboFrequency.Name = "cboFrequency"
        Me.cboFrequency.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFrequency.Properties.Appearance.Options.UseFont = True
        Me.cboFrequency.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboFrequency.Properties.Items.AddRange(New Object() {"11025", "12000", "16000", "22050", "32000", "44100", "48000", "88200", "96000", "192000"})
        Me.cboFrequency.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboFrequency.Size = New System.Drawing.Size(116, 22)
        Me.cboFrequency.TabIndex = 8
        '
        'cboBitrate
        '
        Me.cboBitrate.Location = New System.Drawing.Point(34, 253)
        Me.cboBitrate.Name = "cboBitrate"
        Me.cboBitrate.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboBitrate.Properties.Appearance.Options.UseFont = True
        Me.cboBitrate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboBitrate.Properties.Items.AddRange(New Object() {"8", "12", "16", "20", "24", "32", "40", "48", "56", "64", "80", "96", "112", "128", "160", "192", "224", "256", "320"})
        Me.cboBitrate.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboBitrate.Size = New System.Drawing.Size(116, 22)
        Me.cboBitrate.TabIndex = 7
        '
        'txtPassword
        '
        Me.txtPassword.EditValue = ""
        Me.txtPassword.Location = New System.Drawing.Point(302, 204)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Properties.Appearance.Options.UseFont = True
        Me.txtPassword.Properties.UseSystemPasswordChar = True
        Me.txtPassword.Size = New System.Drawing.Size(219, 22)
        Me.txtPassword.TabIndex = 6
        '
        'LabelControl8
        '
        Me.LabelControl8.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl8.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl8.Appearance.Options.UseBackColor = True
        Me.LabelControl8.Appearance.Options.UseFont = True
        Me.LabelControl8.Location = New System.Drawing.Point(34, 232)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(73, 15)
        Me.LabelControl8.TabIndex = 97
        Me.LabelControl8.Text = "Bitrate (kbps)"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.Appearance.Options.UseBackColor = True
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Location = New System.Drawing.Point(302, 183)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(56, 15)
        Me.LabelControl2.TabIndex = 94
        Me.LabelControl2.Text = "Password"
        '
        'txtStreamURL
        '
        Me.txtStreamURL.EditValue = ""
        Me.txtStreamURL.Location = New System.Drawing.Point(34, 155)
        Me.txtStreamURL.Name = "txtStreamURL"
        Me.txtStreamURL.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStreamURL.Properties.Appearance.Options.UseFont = True
        Me.txtStreamURL.Size = New System.Drawing.Size(250, 22)
        Me.txtStreamURL.TabIndex = 2
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.Options.UseBackColor = True
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(34, 134)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(124, 15)
        Me.LabelControl1.TabIndex = 93
        Me.LabelControl1.Text = "Server Hostname or IP"
        '
        'txtDescription
        '
        Me.txtDescription.EditValue = ""
        Me.txtDescription.Location = New System.Drawing.Point(34, 57)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescription.Properties.Appearance.Options.UseFont = True
        Me.txtDescription.Size = New System.Drawing.Size(487, 22)
        Me.txtDescription.TabIndex = 0
        '
        'pageStation
        '
        Me.pageStation.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.pageStation.Appearance.Options.UseBackColor = True
        Me.pageStation.Caption = "pageStation"
        Me.pageStation.Controls.Add(Me.txtTitle)
        Me.pageStation.Controls.Add(Me.txtWebURL)
        Me.pageStation.Controls.Add(Me.LabelControl3)
        Me.pageStation.Controls.Add(Me.txtGenre)
        Me.pageStation.Controls.Add(Me.LabelControl4)
        Me.pageStation.Controls.Add(Me.chkPublic)
        Me.pageStation.Controls.Add(Me.LabelControl5)
        Me.pageStation.Name = "pageStation"
        Me.pageStation.Size = New System.Drawing.Size(559, 369)
        '
        'chkPublic
        '
        Me.chkPublic.Location = New System.Drawing.Point(34, 198)
        Me.chkPublic.Name = "chkPublic"
        Me.chkPublic.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPublic.Properties.Appearance.Options.UseFont = True
        Me.chkPublic.Properties.Caption = "Public"
        Me.chkPublic.Size = New System.Drawing.Size(65, 19)
        Me.chkPublic.TabIndex = 3
        '
        'pageBillboard
        '
        Me.pageBillboard.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.pageBillboard.Appearance.Options.UseBackColor = True
        Me.pageBillboard.Caption = "pageBillboard"
        Me.pageBillboard.Controls.Add(Me.chkDelayMetaData)
        Me.pageBillboard.Controls.Add(Me.spnDelayMetaData)
        Me.pageBillboard.Controls.Add(Me.chkNoMeta)
        Me.pageBillboard.Name = "pageBillboard"
        Me.pageBillboard.Size = New System.Drawing.Size(559, 369)
        '
        'chkDelayMetaData
        '
        Me.chkDelayMetaData.Location = New System.Drawing.Point(34, 71)
        Me.chkDelayMetaData.Name = "chkDelayMetaData"
        Me.chkDelayMetaData.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDelayMetaData.Properties.Appearance.Options.UseFont = True
        Me.chkDelayMetaData.Properties.Caption = "Delay Metadata send (Milliseconds)"
        Me.chkDelayMetaData.Size = New System.Drawing.Size(225, 19)
        Me.chkDelayMetaData.TabIndex = 83
        '
        'spnDelayMetaData
        '
        Me.spnDelayMetaData.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnDelayMetaData.Location = New System.Drawing.Point(265, 70)
        Me.spnDelayMetaData.Name = "spnDelayMetaData"
        Me.spnDelayMetaData.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spnDelayMetaData.Properties.Appearance.Options.UseFont = True
        Me.spnDelayMetaData.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spnDelayMetaData.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.spnDelayMetaData.Properties.IsFloatValue = False
        Me.spnDelayMetaData.Properties.Mask.EditMask = "d"
        Me.spnDelayMetaData.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spnDelayMetaData.Properties.MaxValue = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.spnDelayMetaData.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnDelayMetaData.Size = New System.Drawing.Size(76, 22)
        Me.spnDelayMetaData.TabIndex = 82
        '
        'chkNoMeta
        '
        Me.chkNoMeta.Location = New System.Drawing.Point(34, 36)
        Me.chkNoMeta.Name = "chkNoMeta"
        Me.chkNoMeta.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoMeta.Properties.Appearance.Options.UseFont = True
        Me.chkNoMeta.Properties.Caption = "Don't send Meta / Billboard data for this encoder"
        Me.chkNoMeta.Size = New System.Drawing.Size(292, 19)
        Me.chkNoMeta.TabIndex = 10
        '
        'pageStatistics
        '
        Me.pageStatistics.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.pageStatistics.Appearance.Options.UseBackColor = True
        Me.pageStatistics.Caption = "pageStatistics"
        Me.pageStatistics.Controls.Add(Me.pnlStats)
        Me.pageStatistics.Controls.Add(Me.rdoStats)
        Me.pageStatistics.Name = "pageStatistics"
        Me.pageStatistics.Size = New System.Drawing.Size(559, 369)
        '
        'pnlStats
        '
        Me.pnlStats.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.pnlStats.Appearance.Options.UseBackColor = True
        Me.pnlStats.Controls.Add(Me.LabelControl29)
        Me.pnlStats.Controls.Add(Me.cboStatServerType)
        Me.pnlStats.Controls.Add(Me.LabelControl33)
        Me.pnlStats.Controls.Add(Me.txtStatServer)
        Me.pnlStats.Controls.Add(Me.spnStatPort)
        Me.pnlStats.Controls.Add(Me.LabelControl32)
        Me.pnlStats.Controls.Add(Me.LabelControl30)
        Me.pnlStats.Controls.Add(Me.txtStatPassword)
        Me.pnlStats.Controls.Add(Me.txtStatSID)
        Me.pnlStats.Controls.Add(Me.LabelControl31)
        Me.pnlStats.Location = New System.Drawing.Point(15, 100)
        Me.pnlStats.Name = "pnlStats"
        Me.pnlStats.Size = New System.Drawing.Size(527, 177)
        Me.pnlStats.TabIndex = 171
        Me.pnlStats.Visible = False
        '
        'LabelControl29
        '
        Me.LabelControl29.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl29.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl29.Appearance.Options.UseBackColor = True
        Me.LabelControl29.Appearance.Options.UseFont = True
        Me.LabelControl29.Location = New System.Drawing.Point(19, 16)
        Me.LabelControl29.Name = "LabelControl29"
        Me.LabelControl29.Size = New System.Drawing.Size(64, 15)
        Me.LabelControl29.TabIndex = 170
        Me.LabelControl29.Text = "Server Type"
        '
        'cboStatServerType
        '
        Me.cboStatServerType.Location = New System.Drawing.Point(19, 37)
        Me.cboStatServerType.Name = "cboStatServerType"
        Me.cboStatServerType.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboStatServerType.Properties.Appearance.Options.UseFont = True
        Me.cboStatServerType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboStatServerType.Properties.Items.AddRange(New Object() {"ShoutCast", "IceCast"})
        Me.cboStatServerType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboStatServerType.Size = New System.Drawing.Size(250, 22)
        Me.cboStatServerType.TabIndex = 0
        '
        'LabelControl33
        '
        Me.LabelControl33.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl33.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl33.Appearance.Options.UseBackColor = True
        Me.LabelControl33.Appearance.Options.UseFont = True
        Me.LabelControl33.Location = New System.Drawing.Point(19, 65)
        Me.LabelControl33.Name = "LabelControl33"
        Me.LabelControl33.Size = New System.Drawing.Size(124, 15)
        Me.LabelControl33.TabIndex = 166
        Me.LabelControl33.Text = "Server Hostname or IP"
        '
        'txtStatServer
        '
        Me.txtStatServer.EditValue = ""
        Me.txtStatServer.Location = New System.Drawing.Point(19, 86)
        Me.txtStatServer.Name = "txtStatServer"
        Me.txtStatServer.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStatServer.Properties.Appearance.Options.UseFont = True
        Me.txtStatServer.Size = New System.Drawing.Size(250, 22)
        Me.txtStatServer.TabIndex = 1
        '
        'spnStatPort
        '
        Me.spnStatPort.EditValue = New Decimal(New Integer() {8000, 0, 0, 0})
        Me.spnStatPort.Location = New System.Drawing.Point(287, 86)
        Me.spnStatPort.Name = "spnStatPort"
        Me.spnStatPort.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spnStatPort.Properties.Appearance.Options.UseFont = True
        Me.spnStatPort.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spnStatPort.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.spnStatPort.Properties.IsFloatValue = False
        Me.spnStatPort.Properties.Mask.EditMask = "d"
        Me.spnStatPort.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spnStatPort.Properties.MaxValue = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.spnStatPort.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnStatPort.Size = New System.Drawing.Size(76, 22)
        Me.spnStatPort.TabIndex = 2
        '
        'LabelControl32
        '
        Me.LabelControl32.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl32.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl32.Appearance.Options.UseBackColor = True
        Me.LabelControl32.Appearance.Options.UseFont = True
        Me.LabelControl32.Location = New System.Drawing.Point(19, 114)
        Me.LabelControl32.Name = "LabelControl32"
        Me.LabelControl32.Size = New System.Drawing.Size(56, 15)
        Me.LabelControl32.TabIndex = 167
        Me.LabelControl32.Text = "Password"
        '
        'LabelControl30
        '
        Me.LabelControl30.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl30.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl30.Appearance.Options.UseBackColor = True
        Me.LabelControl30.Appearance.Options.UseFont = True
        Me.LabelControl30.Location = New System.Drawing.Point(287, 65)
        Me.LabelControl30.Name = "LabelControl30"
        Me.LabelControl30.Size = New System.Drawing.Size(23, 15)
        Me.LabelControl30.TabIndex = 169
        Me.LabelControl30.Text = "Port"
        '
        'txtStatPassword
        '
        Me.txtStatPassword.EditValue = ""
        Me.txtStatPassword.Location = New System.Drawing.Point(19, 135)
        Me.txtStatPassword.Name = "txtStatPassword"
        Me.txtStatPassword.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStatPassword.Properties.Appearance.Options.UseFont = True
        Me.txtStatPassword.Properties.UseSystemPasswordChar = True
        Me.txtStatPassword.Size = New System.Drawing.Size(250, 22)
        Me.txtStatPassword.TabIndex = 4
        '
        'txtStatSID
        '
        Me.txtStatSID.EditValue = ""
        Me.txtStatSID.Location = New System.Drawing.Point(380, 86)
        Me.txtStatSID.Name = "txtStatSID"
        Me.txtStatSID.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStatSID.Properties.Appearance.Options.UseFont = True
        Me.txtStatSID.Size = New System.Drawing.Size(126, 22)
        Me.txtStatSID.TabIndex = 3
        '
        'LabelControl31
        '
        Me.LabelControl31.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl31.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl31.Appearance.Options.UseBackColor = True
        Me.LabelControl31.Appearance.Options.UseFont = True
        Me.LabelControl31.Location = New System.Drawing.Point(380, 65)
        Me.LabelControl31.Name = "LabelControl31"
        Me.LabelControl31.Size = New System.Drawing.Size(94, 15)
        Me.LabelControl31.TabIndex = 168
        Me.LabelControl31.Text = "SID / Mount Point"
        '
        'rdoStats
        '
        Me.rdoStats.EditValue = True
        Me.rdoStats.Location = New System.Drawing.Point(30, 26)
        Me.rdoStats.Name = "rdoStats"
        Me.rdoStats.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rdoStats.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoStats.Properties.Appearance.Options.UseBackColor = True
        Me.rdoStats.Properties.Appearance.Options.UseFont = True
        Me.rdoStats.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rdoStats.Properties.ColumnIndent = 47
        Me.rdoStats.Properties.ItemHorzAlignment = DevExpress.XtraEditors.RadioItemHorzAlignment.Near
        Me.rdoStats.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(True, "Get statistics from the connected stream"), New DevExpress.XtraEditors.Controls.RadioGroupItem(False, "Get statistics from a specific URL")})
        Me.rdoStats.Size = New System.Drawing.Size(308, 68)
        Me.rdoStats.TabIndex = 0
        '
        'pageOther
        '
        Me.pageOther.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.pageOther.Appearance.Options.UseBackColor = True
        Me.pageOther.Caption = "pageOther"
        Me.pageOther.Controls.Add(Me.chkIpCheck)
        Me.pageOther.Controls.Add(Me.chkUseDSP)
        Me.pageOther.Controls.Add(Me.chkStartup)
        Me.pageOther.Name = "pageOther"
        Me.pageOther.Size = New System.Drawing.Size(559, 369)
        '
        'chkIpCheck
        '
        Me.chkIpCheck.Location = New System.Drawing.Point(34, 106)
        Me.chkIpCheck.Name = "chkIpCheck"
        Me.chkIpCheck.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIpCheck.Properties.Appearance.Options.UseFont = True
        Me.chkIpCheck.Properties.Caption = "Monitor IP DNS Changes"
        Me.chkIpCheck.Size = New System.Drawing.Size(292, 19)
        Me.chkIpCheck.TabIndex = 14
        '
        'chkUseDSP
        '
        Me.chkUseDSP.Location = New System.Drawing.Point(34, 71)
        Me.chkUseDSP.Name = "chkUseDSP"
        Me.chkUseDSP.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseDSP.Properties.Appearance.Options.UseFont = True
        Me.chkUseDSP.Properties.Caption = "Don't use the VST / DSP processed stream"
        Me.chkUseDSP.Size = New System.Drawing.Size(292, 19)
        Me.chkUseDSP.TabIndex = 13
        '
        'chkStartup
        '
        Me.chkStartup.Location = New System.Drawing.Point(34, 36)
        Me.chkStartup.Name = "chkStartup"
        Me.chkStartup.Properties.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStartup.Properties.Appearance.Options.UseFont = True
        Me.chkStartup.Properties.Caption = "Start this Encoder when LiveStream starts"
        Me.chkStartup.Size = New System.Drawing.Size(292, 19)
        Me.chkStartup.TabIndex = 12
        '
        'frmEncoder
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(838, 474)
        Me.Controls.Add(Me.pnlFrame)
        Me.Controls.Add(Me.lstLog)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.tabPanel)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderEffect = DevExpress.XtraEditors.FormBorderEffect.Shadow
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IconOptions.Icon = CType(resources.GetObject("frmEncoder.IconOptions.Icon"), System.Drawing.Icon)
        Me.IconOptions.Image = CType(resources.GetObject("frmEncoder.IconOptions.Image"), System.Drawing.Image)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEncoder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Encoder Settings"
        CType(Me.tabPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPanel.ResumeLayout(False)
        Me.tabDetails.ResumeLayout(False)
        Me.tabDetails.PerformLayout()
        CType(Me.txtBillboardFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabLogging.ResumeLayout(False)
        Me.tabLogging.PerformLayout()
        CType(Me.chkLogging.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLogPath.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboLogAs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSilence.ResumeLayout(False)
        Me.tabSilence.PerformLayout()
        CType(Me.chkEmailSilence.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSilenceLength.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkOnSilenceUseEmergency.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEmergencyFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.barSilenceThreshold.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.barSilenceThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabDSP.ResumeLayout(False)
        Me.tabDSP.PerformLayout()
        CType(Me.txtDSPFilename.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkStartWithDSP.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAudio.ResumeLayout(False)
        Me.tabAudio.PerformLayout()
        CType(Me.cboRight.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboLeft.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboDevices.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboDeviceType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboCapture.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTitle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWebURL.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtGenre.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlFrame, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFrame.ResumeLayout(False)
        CType(Me.navFrame, System.ComponentModel.ISupportInitialize).EndInit()
        Me.navFrame.ResumeLayout(False)
        Me.pageServer.ResumeLayout(False)
        Me.pageServer.PerformLayout()
        CType(Me.txtUsername.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboServerType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnPort.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSID.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboChannels.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboEncodeType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboFrequency.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboBitrate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStreamURL.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDescription.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pageStation.ResumeLayout(False)
        Me.pageStation.PerformLayout()
        CType(Me.chkPublic.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pageBillboard.ResumeLayout(False)
        CType(Me.chkDelayMetaData.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnDelayMetaData.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkNoMeta.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pageStatistics.ResumeLayout(False)
        CType(Me.pnlStats, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStats.ResumeLayout(False)
        Me.pnlStats.PerformLayout()
        CType(Me.cboStatServerType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStatServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnStatPort.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStatPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStatSID.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rdoStats.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pageOther.ResumeLayout(False)
        CType(Me.chkIpCheck.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUseDSP.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkStartup.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
