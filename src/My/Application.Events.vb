' Reads the command-line switches into shared AppHost.AppHelpers settings, then claims a named
' mutex so only one process runs per profile name. The profile switch must be parsed before the
' mutex is created, because the mutex name includes ProfileName.
Imports System.Security.Principal
Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
            ' Check for start minimised parameter

            For Each s In Environment.GetCommandLineArgs

                ' This is a case-insensitive substring match, so any argument containing "/min"
                ' sets the flag.
                If s.ToLower.Contains("/min") = True Then
                    AppHost.AppHelpers.StartMinimised = True
                End If

                If s.ToLower.Contains("/profile:") = True Then
                    ' The expected form is number-name. If the prefix is stripped,
                    ' "/Profile:2-Studio" splits into "2" and "studio".
                    Dim vValues() As String = CType(AppHost.AppHelpers.ReplaceText(s.ToLower, "/profile:", "", True), String).Split("-"c)

                    ' With no dash, the whole value becomes the name and ProfileNumber keeps its
                    ' previous value.
                    If UBound(vValues) > 0 Then
                        AppHost.AppHelpers.ProfileName = vValues(1)
                        If IsNumeric(vValues(0)) Then
                            AppHost.AppHelpers.ProfileNumber = CInt(vValues(0))
                        End If
                    Else
                        AppHost.AppHelpers.ProfileName = vValues(0)
                    End If

                    AppHost.AppHelpers.UseProfile = True

                    ' A bracketed suffix is added only when the number is above 1, so 2 appends
                    ' "[2]".
                    AppHost.AppHelpers.RegistryPath = "SOFTWARE\LorreRio\LiveStream" & If(AppHost.AppHelpers.ProfileNumber > 1, "[" & AppHost.AppHelpers.ProfileNumber & "]", "")

                End If
            Next

            instanceMutex = New System.Threading.Mutex(False, "GaltaVia" & AppHost.AppHelpers.ProfileName)

            ' A zero timeout tests ownership without blocking. The field keeps the mutex held for
            ' the process's lifetime.
            If instanceMutex.WaitOne(0, False) = False Then
                ' The mutex was already acquired by another instance of this application.
                instanceMutex.Close()
                instanceMutex.Dispose()
                instanceMutex = Nothing
                MessageBox.Show("Another instance of LorreRio LiveStream is already running!", "Already Running", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End
            End If

        End Sub

    End Class

End Namespace
