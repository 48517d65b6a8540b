Imports System.Net.Sockets
Imports AppHost
Imports Newtonsoft.Json

''' <summary>
''' Sends the audio level to LorreRio Monitor on MonitorMachine: a TCP connection to the MonitorPort
''' setting, one AudioLevels message in JSON per line.
''' </summary>
Public Class LevelMonitor

    Public Property MonitorMachine As String = "localhost"
    Public Property Multistation As Integer

    Private _client As TcpClient

    ''' <summary>Starts connecting unless connected or connecting; called on every level tick, so it never waits.</summary>
    Public Sub StartServer()
        If _client IsNot Nothing Then Return
        Dim client As New TcpClient()
        _client = client
        client.ConnectAsync(MonitorMachine, CInt(Val(AppHelpers.ReadSetting("Settings", "MonitorPort", "1072")))).ContinueWith(
            Sub(t)
                If t.IsFaulted AndAlso _client Is client Then StopServer()
            End Sub)
    End Sub

    Public Sub Send(level As String)
        If _client Is Nothing OrElse Not _client.Connected Then Return
        Dim message As New AudioLevels With {.SetLevels = True, .Value = CInt(Val(level)), .Multistation = Multistation, .PC = My.Computer.Name.ToUpper()}
        Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(message) & vbCrLf)
        Try
            _client.GetStream().Write(bytes, 0, bytes.Length)
        Catch
            StopServer()
        End Try
    End Sub

    Public Sub StopServer()
        _client?.Close()
        _client = Nothing
    End Sub

End Class
