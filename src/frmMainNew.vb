Imports Un4seen.Bass
Imports System.Net.Sockets
Imports Newtonsoft


Partial Public Class frmMainNew
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents tmrGeneral As New Timer
    Friend WithEvents tmrCastServiceHealth As New Timer
    Friend WithEvents tmrMultistationHealth As New Timer
    Friend WithEvents tmrBuffer As New Timer
    Private WebServerObject As HTTPServer

    Public Sub New()
        InitializeComponent()
        tmrLevels = New Timer
        tmrMeta = New Timer With {.Interval = 1000, .Enabled = True}
        tmrStart = New Timer With {.Interval = 1000, .Enabled = True}
        tmrLog = New Timer
        tmrCheck = New Timer
        SockServer = New SocketTools.InternetServer
        SockMeta = New SocketTools.InternetServer
        MainEncoder = New Encoder
    End Sub

    ''' <summary>
    ''' Moves the queued program messages into the log window, oldest first.
    ''' </summary>
    Private Sub ShowQueuedLogMessages(sender As Object, e As EventArgs) Handles tmrLogMessage.Tick
        Dim line As String = Nothing
        Do While AppHost.AppHelpers.ProgramLog.TryDequeue(line)
            My.Forms.frmLog.UpdateLogWindow(0, line)
        Loop
    End Sub

    ''' <summary>
    ''' The emergency file's fade-out has ended: the stream is stopped and freed.
    ''' </summary>
    Private Sub OnEmergencyFadeEnded(handle As Integer, channel As Integer, data As Integer, user As IntPtr)
        _fadingOutEmergencyFile = False
        StopPlayback()
    End Sub

    ''' <summary>
    ''' Shows the title from the meta capture server and sends it to the running encoders.
    ''' </summary>
    Private Sub UpdateMetaDisplay()
        UpdateStatusDisplay(Nothing, Nothing)
        For Each row As ctlEncoder In pnlEncoders.Controls
            If row.tglActive.IsOn AndAlso Not row.Encoder.DontSendMeta Then row.Encoder.MetaOverride = _currentMetadata
        Next
    End Sub

    ''' <summary>
    ''' Stops and resets the meta and control servers; MetaCapture then starts them again.
    ''' </summary>
    Private Sub CloseInternetServerRoutine()
        SockMeta.Stop()
        SockMeta.Reset()
        SockServer.Stop()
        SockServer.Reset()
        MetaCapture()
    End Sub

    Private Sub OnServerConnect(sender As Object, e As SocketTools.InternetServer.ConnectEventArgs) Handles SockServer.OnConnect
        ' Any error from Accept is discarded, so a failed accept leaves no trace here.
        On Error Resume Next
        SockServer.Accept(e.Handle, SocketTools.InternetServer.AcceptOptions.Suspended)
    End Sub

    Private Class ListItem
        Private m_Name As String
        Private m_Code As Integer

        Public Sub New(name As String, code As Integer)
            m_Name = name
            m_Code = code
        End Sub

        ''' <summary>
        ''' List controls show this name; the numeric code is read back through GetValue.
        ''' </summary>
        Overrides Function ToString() As String
            ToString = m_Name
        End Function

        Public Function GetValue() As Integer
            GetValue = m_Code
        End Function

    End Class

End Class
