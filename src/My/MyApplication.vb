Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    Partial Class MyApplication

        ''' <summary>
        ''' Held for the whole run so this profile's instance lock stays taken.
        ''' </summary>
        Private instanceMutex As System.Threading.Mutex

    End Class

End Namespace
