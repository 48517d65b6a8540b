Namespace Global.AppHost

    ''' <summary>
    ''' The program's shared helpers and start-up state.
    ''' </summary>
    Public Module AppHelpers

        ''' <summary>Set by /min on the command line.</summary>
        Public StartMinimised As Boolean

        ''' <summary>The profile name from /profile:N-name, lowercased; "" without a profile.</summary>
        Public ProfileName As String = ""

        ''' <summary>The profile number from /profile:N-name.</summary>
        Public ProfileNumber As Integer

        Public UseProfile As Boolean

        ''' <summary>The settings key under the current user; profiles above 1 get "[N]" appended.</summary>
        Public RegistryPath As String = "SOFTWARE\LorreRio\LiveStream"

        ''' <summary>Replaces every occurrence of find in text, ignoring case when asked.</summary>
        Public Function ReplaceText(text As String, find As String, replacement As String, ignoreCase As Boolean) As String
            Return Microsoft.VisualBasic.Strings.Replace(text, find, replacement, 1, -1, If(ignoreCase, CompareMethod.Text, CompareMethod.Binary))
        End Function

    End Module

End Namespace
