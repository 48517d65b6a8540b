Imports System.Reflection
Imports Microsoft.Win32

''' <summary>The program's start: My.MyApplication opens the main window; /profile picks the settings key.</summary>
Public Class MainWindowTests

    <Fact>
    Public Sub StartPathOpensMainWindowWithItsToolbarTitleAndFooter()
        Ui.Run(Sub()
                   ' An old install's settings are migrated at start; a DSP record without the enabled flag is kept.
                   Directory.CreateDirectory("C:\LorreRio\LiveStream")
                   AppHost.AppHelpers.SaveSetting("Settings", "Version", "0")
                   ' The old record holds a name, ChrW(1), a path and ChrW(0), with no enabled
                   ' flag. The assertion below gives the form it must be rewritten to.
                   AppHost.AppHelpers.SaveSetting("Settings", "DSPs", "Echo" & ChrW(1) & "/dsp/Studio/echo.dll" & ChrW(0))
                   Dim app As New GaltaVia.My.MyApplication()
                   ' OnCreateMainForm is non-public, so it is invoked by reflection. This creates
                   ' the main window the same way the application start does, without running the
                   ' application's message loop.
                   app.GetType().GetMethod("OnCreateMainForm", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(app, Nothing)
                   Dim main As GaltaVia.frmMainNew = app.GetType().GetProperty("MainForm", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(app)
                   main.Show()
                   Ui.Pump(1)

                   ' Captions are sorted so the check does not depend on the order of the buttons.
                   Dim captions = main.pnlControl.Controls.OfType(Of GaltaVia.AppButton)().Select(Function(b) b.Text).OrderBy(Function(t) t)
                   Assert.Equal({"Add Encoder", "Copy Encoder", "Delete Encoder", "Edit Encoder", "Log", "Settings", "Start All Encoders", "Stop All Encoders"}, captions)
                   Assert.StartsWith("LiveStream v4.12.2023.0901 [Not Licensed]", main.Text)
                   Assert.True(Ui.Wait(Function() main.lblInformation.Text.Contains("You need a license")))
                   ' The encoder count label must match the number of row controls in the panel.
                   Assert.Equal(main.pnlEncoders.Controls.Count.ToString(), main.lblEncoderCount.Text)
                   ' After migration the record is the flag "1", the name prefixed with the path's
                   ' folder in parentheses, the lower-cased path and the folder name. Fields are
                   ' separated by ChrW(1) and the record ends with ChrW(0).
                   Assert.Equal("1" & ChrW(1) & "(Studio) Echo" & ChrW(1) & "/dsp/studio/echo.dll" & ChrW(1) & "Studio" & ChrW(0), AppHost.AppHelpers.ReadSetting("Settings", "DSPs", ""))
                   Process.Start("rm", "-r """ & Path.GetFullPath("C:\LorreRio\LiveStream") & """").WaitForExit()  ' Mono's path mapping cannot delete it
                   ' This window was not opened through StartProgram, so it is disposed here
                   ' directly, with its main encoder first.
                   main.MainEncoder.Dispose()
                   main.Dispose()
               End Sub)
    End Sub

    <Fact>
    Public Sub ProfileOptionPicksNumberedSettingsKeyAndNamedLog()
        Dim folder As String = Path.GetDirectoryName(GetType(GaltaVia.frmMainNew).Assembly.Location)
        ' Profile number 3 selects the key with "[3]" in it. The key is deleted first so any
        ' Version value found must come from this run.
        Dim key As String = "SOFTWARE\LorreRio\LiveStream[3]\Settings"
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\LorreRio\LiveStream[3]", False)
        ' In /profile:3-Studio, the number before the dash picks the settings key and the part
        ' after it names the log.
        Using program As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(folder, "GaltaVia.exe") & """ /profile:3-Studio") With {.UseShellExecute = False})
            Try
                ' The expected log name is today's date as yyyy-MM-dd, the machine name in upper
                ' case, and the profile name in lower case.
                Dim log As String = Path.Combine(folder, "Logs-LiveStream", Now.ToString("yyyy-MM-dd") & " " & Environment.MachineName.ToUpper() & " LorreRio LiveStream studio Event Log.log")
                Dim until As Date = Now.AddSeconds(30)
                ' And binds tighter than OrElse, so polling every 200 ms stops once both the log
                ' and the Version value exist, or after 30 seconds.
                Do Until File.Exists(log) AndAlso VersionIn(key) IsNot Nothing OrElse Now > until
                    Threading.Thread.Sleep(200)
                Loop
                Assert.True(File.Exists(log), "no log file named for the profile")
                Assert.Equal("41220230901", VersionIn(key))
            Finally
                ' The program keeps running on its own, so it is killed in Finally whatever the
                ' assertions did.
                program.Kill()
            End Try
        End Using
    End Sub

    Private Shared Function VersionIn(key As String) As Object
        Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(key)
            ' A missing key makes OpenSubKey return Nothing, and ?. then returns Nothing instead
            ' of throwing.
            Return k?.GetValue("Version")
        End Using
    End Function

End Class
