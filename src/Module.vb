' Declares a Friend class holding one private shared Boolean and a shared ResetState method.
Imports System.Security.Principal
Imports System.Reflection
Imports System.Web

Friend Class [Module]

    Private Shared state As Boolean
    Friend Shared Sub ResetState()
    End Sub

End Class
