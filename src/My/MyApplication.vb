Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    Partial Class MyApplication

        ''' <summary>
        ''' Held for the whole run so this profile's instance lock stays taken.
        ''' </summary>
        Private instanceMutex As System.Threading.Mutex

        ''' <summary>
        ''' Ends the process once the main window has closed. Mono aborts background workers at exit
        ''' and waits for them, and the encoders' workers (On Error Resume Next loops) never end.
        ''' </summary>
        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            Environment.Exit(0)
        End Sub

    End Class

End Namespace
