Imports System.ComponentModel
Imports System.IO
Imports System.Net.Mail
Imports System.Web
Imports Newtonsoft.Json
Imports SocketTools
Imports AppHost

Public Class LoggingClass

    ''' <summary>
    ''' The machine name is upper-cased and goes into every log file name, so each machine writes to
    ''' its own file.
    ''' </summary>
    Private strAppName As String = My.Computer.Name.ToUpper
    ''' <summary>
    ''' The date is part of the name, so each day's entries go to their own file, e.g. "yyyy-MM-dd
    ''' MACHINE LorreRio LiveStream Title Event Log.log". The title part is left out when ProfileName
    ''' is empty.
    ''' </summary>
    Private LogFileName As String = DateTime.Now.ToString("yyyy-MM-dd") & " " & strAppName & " LorreRio LiveStream" & If(AppHelpers.ProfileName = "", "", " " & AppHelpers.ProfileName) & " Event Log.log"
    ''' <summary>
    ''' SendToFile writes only while this is True and the application is not in debug mode; it
    ''' starts True, so file logging is on unless a caller turns it off.
    ''' </summary>
    Public DebuggingOn As Boolean = True
#Region "Timers"
    ''' <summary>
    ''' Rebuilding the file name each second means a run that passes midnight, or a change of
    ''' ProfileName, moves to a new file without a restart.
    ''' </summary>
    Private WithEvents tmrLogFileName As New Timer
#End Region
#Region "Timer Events"
    ''' <summary>
    ''' Uses the same expression as the LogFileName initializer, so a format change must be made in
    ''' both places; with On Error Resume Next, a failure leaves the previous name in use.
    ''' </summary>
    Private Sub tmrLogFileName_Tick(sender As Object, e As EventArgs) Handles tmrLogFileName.Tick
        On Error Resume Next
        ' 1 second

        LogFileName = DateTime.Now.ToString("yyyy-MM-dd") & " " & strAppName & " LorreRio LiveStream" & If(AppHelpers.ProfileName = "", "", " " & AppHelpers.ProfileName) & " Event Log.log"
    End Sub
#End Region

    ''' <summary>
    ''' The timer only refreshes the name; LogFileName is already valid before the first tick
    ''' because its initializer ran at construction.
    ''' </summary>
    Public Sub New()

        tmrLogFileName.Interval = 1000 ' 1 sec
        tmrLogFileName.Enabled = True

    End Sub

    ''' <summary>
    ''' The text always goes to SendToFile, which applies its own conditions, and goes to the
    ''' on-screen log only when SendToApp is set. For example, LogMe("x", False, True) writes " *
    ''' Error Handler * x" to the file only; errors are swallowed so logging never raises to the
    ''' caller.
    ''' </summary>
    Public Sub LogMe(LogText As String, SendToApp As Boolean, Optional FromErrorHandler As Boolean = False)

        On Error Resume Next

        Dim TextToBeLogged As String
        TextToBeLogged = If(FromErrorHandler, " * Error Handler * ", "") & LogText
        'Log To File
        SendToFile(TextToBeLogged)

        'Log To Output
        If SendToApp Then SendtoInterface(TextToBeLogged)

    End Sub

    ''' <summary>
    ''' Only adds a timestamped line to AppHelpers.ProgramLog; nothing here reads the queue back.
    ''' </summary>
    Private Sub SendtoInterface(LogText As String)

        On Error Resume Next

        'Log To Output

        AppHelpers.ProgramLog.Enqueue(DateTime.Now.ToString.DisplayFormat & " -- " & LogText)
    End Sub

    ''' <summary>
    ''' Creates the Logs-LiveStream folder under the startup path on first use. Each call opens and
    ''' closes the file, so no handle is held between entries.
    ''' </summary>
    Private Sub SendToFile(LogText As String)

        On Error Resume Next

        If Not AppHelpers.IsDebugMode() And DebuggingOn Then
            If Not My.Computer.FileSystem.DirectoryExists(Application.StartupPath & "\Logs-LiveStream") Then My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\Logs-LiveStream")

            ' FileMode.Append creates the file when it is missing, and FileShare.ReadWrite lets
            ' other processes keep the same log open while this entry is written.
            Using fileStream As New FileStream(Application.StartupPath & "\Logs-LiveStream\" & LogFileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                Using streamWriter As New IO.StreamWriter(fileStream)
                    ' The newline comes before each entry rather than after it, so the file begins
                    ' with an empty line and its last line has no line break. The "H" pattern
                    ' gives a 24-hour clock without a leading zero, for example 9:05:03.042.
                    streamWriter.Write(Environment.NewLine & DateTime.Now.ToString("yyyy-MM-dd H:mm:ss.fff") & " -- " & LogText)
                End Using
            End Using

        End If
    End Sub
End Class
Public Class ONE_Utils
    ''' <summary>
    ''' Appends CR LF to the text and returns the result of SocketWrench.Write, passing the string's
    ''' character count as the length.
    ''' </summary>
    Public Shared Function SendToSocket(ByVal [String] As String, ByRef SocketWrench As SocketTools.SocketWrench) As Integer

        ' An On Error statement stays in force for the rest of the procedure once it runs, so
        ' errors are suppressed only when no debugger is attached.
        If Not Diagnostics.Debugger.IsAttached Then

            On Error Resume Next
        End If

        Dim SendString As String
        SendString = [String] & Chr(13) & Chr(10)

        ' Send A Command To LorreRio SERVER
        SendToSocket = SocketWrench.Write(SendString, SendString.Length)

    End Function
End Class
''' <summary>
''' Registers this program with a monitor service over TCP on a timer, parses replies of the form
''' key=value&amp;key=value, and tracks the license state together with a four-day grace period
''' after communication errors.
''' </summary>
Public Class ProLicense : Implements IDisposable

    ''' <summary>
    ''' Created once per instance in New and sent in both the connect and disconnect messages, so
    ''' both refer to the same session.
    ''' </summary>
    Private tmpGuid As String
    ''' <summary>
    ''' Set only from a "hasalicense" reply value, and cleared when the grace period runs out.
    ''' </summary>
    Public _HasALicense As Boolean
    ''' <summary>
    ''' The text shown for the license; it is replaced by GetLicenseExpiryText after each
    ''' registration and by tmrTemp_Tick during a grace period.
    ''' </summary>
    Public ExpiryDateText As String = "Not Licensed"
    Public LicenseStatusText As String = ""
    ''' <summary>
    ''' True while a grace period is running, which starts after a communication error while
    ''' licensed.
    ''' </summary>
    Dim license_Exception As Boolean
    Public TMPLicenseText As String
    ''' <summary>
    ''' UTC end of the grace period, set four days after the first error.
    ''' </summary>
    Private Expiration As Date
    Dim Lick_Exception_StartDate As Date = "2000-01-01 00:00:00"
#Region "Timers"
    ''' <summary>
    ''' Ticks every second to refresh the grace-period countdown.
    ''' </summary>
    Private WithEvents tmrTemp As New Timer
    ''' <summary>
    ''' Starts a background registration on each tick. After each registration its interval becomes
    ''' LongCheckTimer when licensed or 10 seconds when not.
    ''' </summary>
    Private WithEvents tmrLicense As New Timer
#End Region
#Region "Timer Events"
    ''' <summary>
    ''' Both are reread from settings on every TalkToMonitor call.
    ''' </summary>
    Public MonitorIP As String
    Public MonitorPort As String
    ''' <summary>
    ''' Runs RegisterLicense(True) off the calling thread. Progress value 1 hands control back so
    ''' the timer interval is set from ProgressChanged.
    ''' </summary>
    Private LicenseWorker As New BackgroundWorker
    Private WithEvents SockClient As SocketWrench
    ''' <summary>
    ''' Counts expiry-text requests that failed in a row. From the fourth failure the "License
    ''' Error" text is shown; a successful request resets it to 0.
    ''' </summary>
    Private LicenseErrorCount As Integer = 0
#End Region
    ''' <summary>
    ''' Replaced as a whole from the comma-separated "multistationcount" value, so
    ''' "multistationcount=A,B" gives a list of "A" and "B".
    ''' </summary>
    Public MultiStationLimit As New List(Of String)

    ''' <summary>
    ''' 900000 ms is 15 minutes between checks while licensed.
    ''' </summary>
    Private LongCheckTimer As Long = 900000

    ''' <summary>
    ''' The list changes only when the request succeeds, the program is licensed and the reply is
    ''' not empty; in every other case the previous list is kept.
    ''' </summary>
    Private Sub Get_MultiStationCount()

        Dim datacommand As String = "licensedetails_getmultistationcount"

        Dim ErrorMessage As String = ""
        Dim WebPage As String = TalkToMonitor(datacommand, ErrorMessage)
        ' Check for errors
        If ErrorMessage = "" Then
            If _HasALicense Then
                If WebPage <> "" Then

                    Dim VersionDetails() As String = WebPage.Split("&")

                    For Each VersionDetail In VersionDetails
                        Dim VDArr() As String = VersionDetail.Split("=")
                        ' Skips reply parts that have no "=", which would have no value at index
                        ' 1.
                        If UBound(VDArr) > 0 Then
                            Select Case VDArr(0).ToLower
                                Case "multistationcount"
                                    Dim oStations As New List(Of String)
                                    For Each Station In VDArr(1).Split(",")
                                        oStations.Add(Station)
                                    Next
                                    MultiStationLimit = oStations
                                    oStations = Nothing
                                    Exit For
                            End Select

                        End If
                    Next

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' After up to three errors in a row it returns the previous ExpiryDateText; from the fourth it
    ''' returns "License Error" plus TMPLicenseText. That text has no "expirytext" key, so the loop
    ''' below leaves it as it is. A successful reply gives the value of "expirytext", or the whole
    ''' reply when that key is absent.
    ''' </summary>
    Private Function GetLicenseExpiryText() As String

        Dim datacommand As String = "licensedetails_getexpirytext"

        Dim ErrorMessage As String = ""
        Dim WebPage As String = TalkToMonitor(datacommand, ErrorMessage)
        ' Check for errors
        If ErrorMessage <> "" Then
            ' Starts the grace period on the first error while licensed and adds one to the error
            ' count.
            RegisterLicenseError()
            If LicenseErrorCount > 3 Then
                ' Refreshes TMPLicenseText before it is appended.
                CheckTemporaryLicense()
                WebPage = "License Error" & TMPLicenseText
            Else
                WebPage = ExpiryDateText
            End If
        Else
            ResetLicenseErrors()
        End If

        ' Checked after the error handling because CheckTemporaryLicense may just have cleared the
        ' license.
        If _HasALicense Then
            If WebPage <> "" Then

                Dim VersionDetails() As String = WebPage.Split("&")

                For Each VersionDetail In VersionDetails
                    Dim VDArr() As String = VersionDetail.Split("=")
                    Select Case VDArr(0).ToLower
                        Case "expirytext"
                            WebPage = VDArr(1)
                            Exit For
                    End Select

                Next

                Return WebPage
            Else
                Return ExpiryDateText
            End If
        Else
            AppHelpers.WriteLog(LicenseStatusText, True, False)

            Return "Not Licensed"

        End If

    End Function

    ''' <summary>
    ''' Both values are sent in the connect and disconnect messages.
    ''' </summary>
    Private _Product As String = "LiveStream"
    Private _ProductVer As String = AppHelpers.GetVersion()

    ''' <summary>
    ''' Both timers start at one second, so the first registration attempt comes about one second
    ''' after construction.
    ''' </summary>
    Public Sub New()

        'Software Initialisation
        tmpGuid = System.Guid.NewGuid.ToString()

        tmrLicense.Interval = 1000
        tmrLicense.Enabled = True

        tmrTemp.Interval = 1000
        tmrTemp.Enabled = True

        LicenseWorker.WorkerReportsProgress = True
        LicenseWorker.WorkerSupportsCancellation = True

        LicenseWorker.WorkerReportsProgress = True
        LicenseWorker.WorkerSupportsCancellation = True

        AddHandler LicenseWorker.DoWork, AddressOf Bw_DoWork
        AddHandler LicenseWorker.ProgressChanged, AddressOf Bw_ProgressChanged
        AddHandler LicenseWorker.RunWorkerCompleted, AddressOf Bw_RunWorkerCompleted

    End Sub

    ''' <summary>
    ''' Skipping the tick while the worker is busy keeps at most one registration running at a time.
    ''' </summary>
    Private Sub tmrLicense_Tick(sender As Object, e As EventArgs) Handles tmrLicense.Tick

        If LicenseWorker.IsBusy <> True Then
            ' Start the asynchronous operation.
            LicenseWorker.RunWorkerAsync()

        End If

    End Sub
    ''' <summary>
    ''' Does nothing and returns False unless the AutoLicense setting is true. The reply is
    ''' HTML-decoded and parsed. "hasalicense" counts only if a true "connection" came earlier in
    ''' the same reply, so key order matters. The expiry text and station list are then refreshed.
    ''' </summary>
    Public Function RegisterLicense(ByVal BW As Boolean) As Boolean

        Dim ErrorMessage As String = ""
        Dim Response As String = ""
        Dim issuccess As Boolean
        If CBool(AppHelpers.ReadSetting("Settings", "AutoLicense", True)) = True Then
            Response = "license_connect"
            Response = Response & "&license_guid=" & tmpGuid
            Response = Response & "&license_product=" & _Product
            Response = Response & "&license_productversion=" & _ProductVer
            Response = Response & "&license_machine=" & My.Computer.Name.ToUpper()

            Dim tmplic As String = TalkToMonitor(Response, ErrorMessage)

            If ErrorMessage = "" Then

                If tmplic <> "" Then
                    Dim m_Parms() As String = tmplic.HTMLDecode.Split("&")
                    For Each parm As String In m_Parms
                        Dim spltparm As String() = parm.Split("=")
                        Select Case spltparm(0).ToLower
                            Case "connection"

                                issuccess = spltparm(1)

                            Case "connectiontext"
                                LicenseStatusText = spltparm(1).ToString
                            Case "hasalicense"
                                If issuccess Then
                                    _HasALicense = CBool(spltparm(1))
                                Else
                                    _HasALicense = False
                                End If

                        End Select
                    Next
                End If
            Else
                ' Nothing was parsed on this path, so issuccess is still False and the error text
                ' always becomes the status.
                If issuccess = False Then
                    'A Server Side error
                    LicenseStatusText = ErrorMessage
                End If
            End If

            ExpiryDateText = GetLicenseExpiryText()
            Get_MultiStationCount()
            ' On the worker thread the timer is left alone and progress 1 is reported instead; a
            ' direct call sets the interval here.
            If BW Then
                LicenseWorker.ReportProgress(1)
            Else
                If _HasALicense Then
                    tmrLicense.Interval = LongCheckTimer
                Else
                    tmrLicense.Interval = 10000
                End If

                tmrLicense.Enabled = True

            End If
            ' Logs the class and method name, "ProLicense (RegisterLicense)", on every
            ' registration.
            AppHelpers.LogError(Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name & " (" & Reflection.MethodBase.GetCurrentMethod.Name & ")", False, "", False)

        End If
        Return issuccess

    End Function

    ''' <summary>
    ''' Sends license_disconnect with the same GUID and parses the reply the same way
    ''' RegisterLicense does. It then logs the last response, refreshes the expiry text and stops
    ''' tmrLicense so no further registrations start.
    ''' </summary>
    Public Function Disconnect()
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo ErrorHandler
        End If

        Dim ErrorMessage As String = ""
        Dim Response As String = ""
        Dim tmpLicResponse As String = ""
        Dim issuccess As Boolean

        'Send message to server
        Response = "license_disconnect"
        Response = Response & "&license_guid=" & tmpGuid
        Response = Response & "&license_product=" & _Product
        Response = Response & "&license_productversion=" & _ProductVer
        Response = Response & "&license_machine=" & My.Computer.Name.ToUpper()
        tmpLicResponse = TalkToMonitor(Response, ErrorMessage)
        If ErrorMessage = "" Then

            If tmpLicResponse <> "" Then
                Dim m_Parms() As String = tmpLicResponse.HTMLDecode.Split("&")
                For Each parm As String In m_Parms
                    Dim spltparm As String() = parm.Split("=")
                    Select Case spltparm(0).ToLower
                        Case "connection"

                            issuccess = spltparm(1)

                        Case "connectiontext"
                            LicenseStatusText = spltparm(1).ToString
                        Case "hasalicense"
                            If issuccess Then
                                _HasALicense = CBool(spltparm(1))
                            Else
                                _HasALicense = False
                            End If

                    End Select
                Next
            End If
        Else
            If issuccess = False Then
                'A Server Side error
                LicenseStatusText = ErrorMessage
            End If
        End If
        AppHelpers.WriteLog("License: Last status from Monitor: " & tmpLicResponse & " [Errors] = " & ErrorMessage, True, False)

        ExpiryDateText = GetLicenseExpiryText()
        ' Only the registration timer stops; tmrTemp keeps updating the countdown.
        tmrLicense.Enabled = False
        Exit Function
' When an error is trapped, the steps after the failing line are skipped and only the class and
' method name are logged.
ErrorHandler:
        AppHelpers.LogError(Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name & " (" & Reflection.MethodBase.GetCurrentMethod.Name & ")", False, "", False)


    End Function
    ''' <summary>
    ''' Receives progress 1 from RegisterLicense(True) and applies the same interval rule as the
    ''' direct call, on the thread that raised ProgressChanged rather than the worker.
    ''' </summary>
    Private Sub Bw_ProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        If e.ProgressPercentage = 1 Then
            If _HasALicense Then
                tmrLicense.Interval = LongCheckTimer
            Else
                tmrLicense.Interval = 10000
            End If

            tmrLicense.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Opens a new connection for each request to the configured host and port, which default to
    ''' localhost and 1072. It sends one line, reads one line back, disconnects and returns the
    ''' trimmed reply. A failed connect returns "" with ErrorMessage set. Each caller here checks
    ''' ErrorMessage before using the reply.
    ''' </summary>
    Public Function TalkToMonitor(ByVal s As String, ByRef ErrorMessage As String) As String
        Dim Data As String = ""


        Using sock As New SocketWrench
            sock.Initialize("YOUR_SOCKETTOOLS_RUNTIME_KEY")
            MonitorIP = AppHelpers.ReadSetting("Settings", "MonitorHost", "localhost")
            MonitorPort = AppHelpers.ReadSetting("Settings", "MonitorPort", "1072")
            If MonitorIP = "" Or MonitorPort = "" Then
                ErrorMessage = "Monitor IP or Monitor Port not set"
                Return "Monitor IP or Monitor Port not set"
            End If
            If sock.Connect(MonitorIP, MonitorPort) Then

                SockSend(s, sock)

                ' Trim removes the CR LF that ends the reply.
                Data = sock_GetResponse(sock)
                sock.Disconnect()

            Else
                ErrorMessage = sock.LastErrorString

            End If
        End Using
        Return Data.Trim

    End Function

    ''' <summary>
    ''' Requests are single lines ending in CR LF, matching the line-based reply that
    ''' sock_GetResponse reads.
    ''' </summary>
    Public Function SockSend(ByVal Data As String, ByVal Sockclient As SocketWrench) As SocketWrench.ErrorCode
        Data &= vbCrLf
        Sockclient.Write(Data, Data.Length)
        Return Sockclient.LastError
    End Function

    ''' <summary>
    ''' Reads one character at a time until CR LF arrives, the connection drops or 5000 ms pass,
    ''' testing the time only between reads. Data is returned only if the socket is still connected
    ''' at the end, so a reply followed by a close gives "".
    ''' </summary>
    Private Function sock_GetResponse(ByVal Sockclient As SocketWrench)
        Dim SB As String = ""
        Dim Data As String = ""
        Dim ReadTimeOut As Integer = 5000
        Dim SW As New Stopwatch
        SW.Start()
        Do Until Data.Contains(vbCrLf) Or Not Sockclient.IsConnected Or SW.ElapsedMilliseconds > ReadTimeOut
            Dim tmp As String = ""
            Sockclient.Read(tmp, 1)
            Data &= tmp
        Loop
        SW.Stop()
        SW = Nothing

        If Sockclient.IsConnected Then
            SB = Data
        End If

        Return SB

    End Function

    ''' <summary>
    ''' During a grace period with more than three errors, keeps ExpiryDateText current, for example
    ''' "License Error - Temporary License Expires In 3 Days ".
    ''' </summary>
    Private Sub tmrTemp_Tick(sender As Object, e As EventArgs) Handles tmrTemp.Tick

        CheckTemporaryLicense()

        If license_Exception And LicenseErrorCount > 3 Then ExpiryDateText = "License Error" & TMPLicenseText

    End Sub
    Private Sub RegisterLicenseError()

        ' The grace period starts only once per error run and only while licensed, but the count
        ' rises on every error.
        If Not license_Exception And _HasALicense Then

            license_Exception = True
            Expiration = DateAdd(DateInterval.Day, 4, Date.UtcNow)
            CheckTemporaryLicense()

        End If
        LicenseErrorCount += 1
    End Sub
    ''' <summary>
    ''' Called after a successful expiry-text request and when a grace period ends.
    ''' </summary>
    Private Sub ResetLicenseErrors()

        license_Exception = False
        LicenseErrorCount = 0

    End Sub

    ''' <summary>
    ''' Once Expiration has passed it turns the license off and resets the error state. A later
    ''' successful registration can then license again, and the next failure starts a fresh four-day
    ''' period.
    ''' </summary>
    Private Sub CheckTemporaryLicense()

        If license_Exception Then

            If Date.UtcNow > Expiration Then
                _HasALicense = False

                TMPLicenseText = " - Temporary License Disabled"
                AppHelpers.WriteLog("License has been disabled due to connectivity issues to LorreRio Monitor. Once the connectivity has been resolved the license will automatically be enabled.", True, True)
                ResetLicenseErrors()
            Else
                TMPLicenseText = " - " & TimeLeft(Expiration)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Shows only the largest nonzero unit. 2 days 5 hours gives "2 Days ", 1 day 20 hours gives "1
    ''' Day ", and 45 minutes gives "45 Minutes ", each after "Temporary License Expires In ".
    ''' </summary>
    Public Function TimeLeft(ByVal DateLeft As Date) As String
        On Error Resume Next
        Dim tsLeft As TimeSpan = DateLeft.Subtract(Date.UtcNow)
        Dim mDays As String = ""
        Dim mMinutes As String = ""
        Dim mHours As String = ""
        Dim retT As String = "Temporary License Disabled"
        If tsLeft.Days > 1 Then
            mDays = tsLeft.Days & " Days "
        ElseIf tsLeft.Days = 1 Then
            mDays = tsLeft.Days & " Day "
        Else
            mDays = ""
            If tsLeft.Hours > 1 Then
                mHours = tsLeft.Hours & " Hours "
            ElseIf tsLeft.Hours = 1 Then
                mHours = tsLeft.Hours & " Hour "
            Else
                mHours = ""
                If tsLeft.Minutes > 1 Then
                    mMinutes = tsLeft.Minutes & " Minutes "
                ElseIf tsLeft.Minutes = 1 Then
                    mMinutes = tsLeft.Minutes & " Minute "
                Else
                    mMinutes = ""
                End If
            End If

        End If
        ' With under one minute left, such as 30 seconds, the disabled text is returned even
        ' though Expiration has not yet passed.
        If tsLeft.TotalMinutes >= 1 Then
            retT = "Temporary License Expires In " & mDays & mHours & mMinutes
        End If
        Return retT
    End Function
#Region "Backgroundworker for Timers"
#Region "Async Support"
    ''' <summary>
    ''' Passing True makes RegisterLicense report progress instead of changing the timer from the
    ''' worker thread.
    ''' </summary>
    Private Sub Bw_DoWork(sender As Object, e As DoWorkEventArgs)
        ' Do some time-consuming work on this thread.

        RegisterLicense(True)
    End Sub

    Private Sub Bw_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
    End Sub

    ''' <summary>
    ''' Applies the same interval rule as Bw_ProgressChanged when given progress 1.
    ''' </summary>
    Private Sub BwAsync_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
        If e.ProgressPercentage = 1 Then
            If _HasALicense Then
                tmrLicense.Interval = LongCheckTimer
            Else
                tmrLicense.Interval = 10000
            End If

            tmrLicense.Enabled = True

        End If
    End Sub

    Private Sub BwAsync_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)

    End Sub


#End Region
#Region "IDisposable Support"
    ''' <summary>
    ''' Set after the first Dispose so a repeated call releases nothing twice.
    ''' </summary>
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' SockClient is disposed only when it has been assigned; the worker is always
                ' disposed.
                If Not IsNothing(SockClient) Then SockClient.Dispose()
                LicenseWorker.Dispose()
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub

#End Region

#End Region

End Class
