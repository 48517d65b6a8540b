Imports GaltaVia

''' <summary>The licence check against the refusing stand-in licence server (stubs/LicenceServer).</summary>
Public Class LicenceTests

    <Fact>
    Public Sub BothLicenceRoutesAreRefusedAndTheTitleSaysSo()
        Dim server As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenceServer.exe")
        ' The server runs under mono with two ports, 18072 and 18073. Its standard output is
        ' redirected so the test can wait for it.
        Using refusing As Process = Process.Start(New ProcessStartInfo("mono", """" & server & """ 18072 18073") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                ' This blocks until the server writes its first line of output, so the program is
                ' not started before then.
                refusing.StandardOutput.ReadLine()
                Ui.Run(Sub()
                           ' The settings tree is removed, with no error if it is missing. Because
                           ' the start uses clean:=False, only the settings saved here are
                           ' present.
                           Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(AppHost.AppHelpers.RegistryPath, False)
                           ' This first route points the licence check straight at port 18073.
                           AppHost.AppHelpers.SaveSetting("License", "LicenseServer", "127.0.0.1:18073")
                           AppHost.AppHelpers.SaveSetting("License", "License_Email", "user@example.org")
                           Dim main As frmMainNew = Ui.StartProgram(clean:=False)
                           ' The expected log line carries the result code 1, the server's text,
                           ' the server address and Licensed = False.
                           Assert.True(Ui.Wait(Function() Ui.LogLines().Any(Function(l) l.Contains("License Result: 1 No licence (stand-in licence server) 127.0.0.1:18073 Licensed = False")), 5))
                           Assert.StartsWith("LiveStream v4.12.2023.0901 [Not Licensed]", main.Text)
                           Ui.CloseProgram(main)
                       End Sub)
                Ui.Run(Sub()
                           Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(AppHost.AppHelpers.RegistryPath, False)
                           ' This second route uses LMMode, with the monitor host and port 18072
                           ' passed in the start settings.
                           AppHost.AppHelpers.SaveSetting("License", "LMMode", True)
                           Dim main As frmMainNew = Ui.StartProgram(clean:=False, settings:="MonitorHost=127.0.0.1;MonitorPort=18072")
                           Assert.True(Ui.Wait(Function() AppHost.AppHelpers.g_ProLicense.LicenseStatusText.Contains("stand-in licence server"), 10))
                           ' The licence object's status text and its no-licence flag are both
                           ' checked, not just the window title.
                           Assert.False(AppHost.AppHelpers.g_ProLicense._HasALicense)
                           Assert.True(Ui.Wait(Function() main.Text.StartsWith("LiveStream v4.12.2023.0901 [Not Licensed]"), 10))
                           Assert.True(Ui.Wait(Function() main.lblInformation.Text.Contains("You need a license")))
                           Ui.CloseProgram(main)
                       End Sub)
            Finally
                ' The kill is in Finally so the server process ends even when an assertion fails.
                refusing.Kill()
            End Try
        End Using
    End Sub

End Class
