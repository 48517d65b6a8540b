Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    Partial Class MyApplication

        ''' <summary>
        ''' Held for the whole run so this profile's instance lock stays taken.
        ''' </summary>
        Private instanceMutex As System.Threading.Mutex

        ''' <summary>
        ''' Every encoder keeps several background workers asleep in loops, and Mono's thread pool adds
        ''' threads slowly, so new work (starting a cast, a level update) would wait; a floor avoids it.
        ''' </summary>
        Private Sub MyApplication_StartupPool(sender As Object, e As StartupEventArgs) Handles Me.Startup
            System.Threading.ThreadPool.SetMinThreads(100, 100)
        End Sub

        ''' <summary>
        ''' Ends the process once the main window has closed. Mono aborts background workers at exit
        ''' and waits for them, and the encoders' workers (On Error Resume Next loops) never end.
        ''' </summary>
        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            Environment.Exit(0)
        End Sub

    End Class

End Namespace
