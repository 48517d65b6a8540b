' Stand-in for SocketTools.InternetServer: a TCP server over System.Net (see README).
Namespace SocketTools
    Public Class InternetServer
        Implements IDisposable

        Public Class ConnectEventArgs
            Inherits EventArgs
            Public Sub New(handle As Integer)
                Me.Handle = handle
            End Sub
            Public ReadOnly Property Handle As Integer
        End Class

        Public Class ReadEventArgs
            Inherits EventArgs
            Public Sub New(handle As Integer)
                Me.Handle = handle
            End Sub
            Public ReadOnly Property Handle As Integer
        End Class

        Public Event OnConnect(sender As Object, e As ConnectEventArgs)
        Public Event OnRead(sender As Object, e As ReadEventArgs)

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
