Imports System.ComponentModel
Imports SocketTools

''' <summary>
''' Wraps a SocketTools HttpServer so the rest of the program receives each client command's
''' parameters through the DataReceived event and answers that client through httpSendSuccess or
''' httpSendFail.
''' </summary>
Public Class HTTPServer
    Implements IDisposable
    Public WithEvents httpServer As SocketTools.HttpServer

    Private disposedValue As Boolean
    Private bgwBackGroundWorker As BackgroundWorker = New System.ComponentModel.BackgroundWorker

    Public Event DataReceived(Data As String, ClientID As Integer)

    ''' <summary>
    ''' Creating an instance also initializes and starts the server, so a new object is listening as
    ''' soon as the constructor returns.
    ''' </summary>
    Public Sub New()

        httpServer = New SocketTools.HttpServer
        httpServer.Initialize("YOUR-SOCKETTOOLS-LICENSE-KEY")
        StartServer()

    End Sub

    Public Sub StartServer()

        ' Files are served from the directory named by the HttpServer module setting.
        Dim strPath As String = AppHost.AppHelpers.ModuleSetting("HttpServer")
        With httpServer
            .ServerName = "localhost"
            .ServerAddress = "0.0.0.0"
            ' The port comes from the MetaCapturePort setting and defaults to 8083; a non-numeric
            ' value makes CInt throw.
            .ServerPort = CInt(AppHost.AppHelpers.ReadSetting("Settings", "MetaCapturePort", "8083"))
            .Identity = "LorreRio LiveStream"
            .Directory = strPath
            .MaxClients = 100
            .IdleTime = 1000
            .Secure = False
            .LocalUser = True
            .MultiUser = False
            .LockFiles = False
            .Restricted = False
            .ReadOnly = True
            .HiddenFiles = False
            .CacheTime = 0
            ' A failed Start is only logged, so callers cannot learn from this method whether the
            ' server is listening.
            If .Start() = False Then
                AppHost.AppHelpers.WriteLog("HTTP Server: Couldn't start", True, False)
            Else
                AppHost.AppHelpers.WriteLog("HTTP Server: Started", False, False)
            End If
        End With

    End Sub

    Public Sub StopServer()

        With httpServer
            ' Nothing happens when the server is inactive, and Reset runs only after Stop
            ' succeeds.
            If (httpServer.IsActive) Then
                If (httpServer.Stop()) Then
                    AppHost.AppHelpers.WriteLog("HTTP Server: Stopped", True, False)
                    httpServer.Reset()
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Each command is forwarded with its client id, which handlers pass back to the send methods
    ''' to answer that client.
    ''' </summary>
    Private Sub OnCommand(sender As Object, e As SocketTools.HttpServer.CommandEventArgs) Handles httpServer.OnCommand

        RaiseEvent DataReceived(e.Parameters, e.ClientId)

    End Sub

    Public Sub httpSendSuccess(ID As String)

        On Error GoTo Error_Handler

        httpServer.SendResponse(ID, 200, "OK (" & Now & ")")

Error_Handler:
        AppHost.AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)

    End Sub

    Public Sub httpSendFail(FailCode As String, ClientID As Integer)

        On Error GoTo Error_Handler

        ' Failures are also sent with status 200, so the outcome shows only in the FAIL text with
        ' its code and the current time.
        httpServer.SendResponse(ClientID, 200, "FAIL (" & FailCode & ") (" & Now & ")")

Error_Handler:
        AppHost.AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)

    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)

        ' disposedValue makes a second Dispose call do nothing.
        If (Not Me.disposedValue) Then
            If (disposing) Then
                httpServer.Dispose()
            End If

            Me.disposedValue = True
        End If

    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose

        Me.Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub
End Class
