Imports GaltaVia

''' <summary>The Settings dialog, the log window and closing the main window.</summary>
Public Class SettingsAndLogTests

    <Fact>
    Public Sub SettingsAreSavedAppliedAndComeBackWhenReopened()
        Ui.Run(Sub()
                   Dim main As frmMainNew = Ui.StartProgram()
                   ' The handler is registered before cmdSettings is clicked because the dialog is
                   ' shown modally.
                   Ui.WhenShown(Of frmSettings)(Sub(f)
                                                    f.barSilenceThreshold.Value = 30
                                                    f.txtSilenceLength.Value = 9
                                                    f.chkOnSilenceUseEmergency.Checked = True
                                                    ' The password contains non-ASCII letters so the
                                                    ' reopen check shows they survive saving and loading
                                                    ' unchanged.
                                                    f.txtEmailPassword.Text = "Größe-été"
                                                    Ui.Click(f.cmdSave)
                                                End Sub)
                   Ui.Click(main.cmdSettings)
                   ' Saving must update the running main encoder as well as the stored settings.
                   Assert.Equal(9, main.MainEncoder.SilenceLength)
                   ' The threshold bar is a percentage of 32767: 30 / 100 * 32767 = 9830.1, which
                   ' CInt rounds to 9830.
                   Assert.Equal(CInt(30 / 100 * 32767), main.MainEncoder.SilenceThreshold)
                   Assert.True(main.MainEncoder.SilenceDetection)

                   Dim seen As String = Nothing
                   Ui.WhenShown(Of frmSettings)(Sub(f)
                                                    ' All four fields are read back from a freshly
                                                    ' opened dialog and joined with "|".
                                                    seen = f.barSilenceThreshold.Value & "|" & f.txtSilenceLength.Value & "|" & f.chkOnSilenceUseEmergency.Checked & "|" & f.txtEmailPassword.Text
                                                    Ui.Click(f.cmdCancel)
                                                End Sub)
                   Ui.Click(main.cmdSettings)
                   Assert.Equal("30|9|True|Größe-été", seen)
                   Ui.CloseProgram(main)
               End Sub)
    End Sub

    <Fact>
    Public Sub LogWindowShowsTheProgramsMessagesAndClosingAsksFirst()
        Ui.Run(Sub()
                   Dim main As frmMainNew = Ui.StartProgram()
                   Ui.Click(main.cmdLog)
                   ' Single throws unless exactly one log window is open.
                   Dim log As frmLog = Application.OpenForms.OfType(Of frmLog)().Single()
                   Assert.True(log.Visible)
                   Assert.True(Ui.Wait(Function() log.lstLog.Items.Cast(Of String)().Any(Function(l) l.Contains("Version: 4.12.2023.0901"))))

                   ' The answer is queued before Close because closing asks for confirmation. No
                   ' must leave the window open and visible.
                   Ui.AnswerMessageBox(DialogResult.No)
                   main.Close()
                   Assert.True(main.Visible)
                   Ui.AnswerMessageBox(DialogResult.Yes)
                   ' With Yes the window closes and is disposed, so no CloseProgram call follows.
                   main.Close()
                   Assert.True(main.IsDisposed)
               End Sub)
    End Sub

    <Fact>
    Public Sub EmergencyDateAndOutputMonitorDialogsSaveAndTheMonitorPlays()
        Ui.Run(Sub()
                   Dim main As frmMainNew = Ui.StartProgram()
                   Ui.WhenShown(Of frmSettings)(Sub(f)
                                                    ' This handler is registered inside the settings
                                                    ' handler because the emergency dialog is opened
                                                    ' from the settings dialog while that dialog is
                                                    ' still shown.
                                                    Ui.WhenShown(Of frmEmergencyFile)(Sub(d)
                                                                                          d.spnValue.Value = -3
                                                                                          d.rboIncrement.SelectedIndex = 1
                                                                                          ' This dialog is closed with SimpleButton1 here and
                                                                                          ' with cmdSave when it is opened on its own below.
                                                                                          Ui.Click(d.SimpleButton1)
                                                                                      End Sub)
                                                    Ui.Click(f.cmdEmergencyDate)
                                                    Ui.WhenShown(Of frmOutputMonitor)(Sub(d)
                                                                                          d.cboDevices.SelectedIndex = 1
                                                                                          d.chkEnable.Checked = True
                                                                                          Ui.Click(d.cmdSave)
                                                                                      End Sub)
                                                    Ui.Click(f.cmdOutputMonitor)
                                                    ' This is checked while the settings dialog is still
                                                    ' open, before the settings dialog's own Save is
                                                    ' clicked.
                                                    Assert.True(f.OutputMonitorSaved)
                                                    Ui.Click(f.cmdSave)
                                                End Sub)
                   Ui.Click(main.cmdSettings)
                   Assert.Equal("-3", AppHost.AppHelpers.ReadSetting("Settings", "EmergencyFileDateAdd", ""))
                   Assert.Equal("1", AppHost.AppHelpers.ReadSetting("Settings", "EmergencyFileDateAddInterval", ""))
                   ' The monitor setting stores the chosen device's name, not its list index.
                   Assert.Equal("Speakers (stand-in)", AppHost.AppHelpers.ReadSetting("Settings", "OutputMonitor", ""))
                   ' A non-zero value in the private field _outputMonitorStream is taken to mean
                   ' the monitor has started.
                   Assert.NotEqual(0, Ui.Field(Of Integer)(main, "_outputMonitorStream"))

                   Dim seen As String = Nothing
                   Ui.WhenShown(Of frmEmergencyFile)(Sub(d)
                                                         seen = d.spnValue.Value & "|" & d.rboIncrement.SelectedIndex
                                                         Ui.Click(d.cmdSave)
                                                     End Sub)
                   ' The dialog is opened on its own, outside the settings dialog, so the values
                   ' it shows must come from what was saved.
                   Using dialog As New frmEmergencyFile
                       dialog.ShowDialog()
                   End Using
                   Assert.Equal("-3|1", seen)
                   Ui.CloseProgram(main)
               End Sub)
    End Sub

End Class
