' Sends notification mail either directly over SMTP or by inserting a row into an EmailCommands
' database table, with the route chosen by the EmailType setting read in the constructor. Callers
' fill the public subject, body, recipient and priority fields, may call EmailType to append a
' templated message to the body, then call SendEmail or SendEmailAsync. On the SMTP route,
' ComposeEmailMessage builds the message from the sender settings and recipient fields, and
' SendEmail then sends it once per recipient. SendEmailAsync runs SendEmail on a background worker
' and raises SentSuccessfully or ErrorSending, each carrying LastError.
Imports SocketTools

Public Class EmailClass
    ''' <summary>
    ''' Kept as text and converted with CInt only when connecting. CInt throws if the setting is not
    ''' numeric.
    ''' </summary>
    Private mstrSMTPPort As String = ""
    Private mstrEmailServer As String = ""
    Private mstrEmailUsername As String = ""
    Private mstrEmailFromAddress As String = ""
    Private mstrEmailFromName As String = ""
    Private mstrEmailPassword As String = ""

    ''' <summary>
    ''' SSL and authentication are read only on the SMTP route. mblnEmailAuth is set True whenever
    ''' SMTP settings load, so the username and password are always passed, even when blank.
    ''' </summary>
    Private mblnEmailSSL As Boolean = False
    Private mblnEmailAuth As Boolean = False
    ''' <summary>
    ''' Read on both routes. It configures DataAccess, fills the MultiStation column and selects
    ''' which station's StationName GetDBSetting reads.
    ''' </summary>
    Private mlngMultiStation As Integer = 0

    Public EmailSubject As String = ""
    ''' <summary>
    ''' EmailType appends to this body, and nothing in this class clears it, so the caller must
    ''' reset it between messages or the text accumulates.
    ''' </summary>
    Public EmailBody As String = ""


    Public EmailRecipientsTo As String = ""
    ''' <summary>
    ''' Loaded for both routes but used only on the database route, where a non-empty value replaces
    ''' EmailRecipientsTo.
    ''' </summary>
    Public EmailRecipientsTo2 As String = ""
    Public EmailRecipientsCC As String = ""
    Public EmailRecipientsBCC As String = ""

    ''' <summary>
    ''' The SMTP route maps this to header text. The database route stores its numeric value.
    ''' </summary>
    Public EmailMessagePriority As EnumMailMessagePriority = EnumMailMessagePriority.Normal

    Private mstrApiServer As String = ""
    Private mstrApiUserName As String = ""
    Private mstrApiPassword As String = ""

    Public ApiRecipient As String = ""

    Private mstrApiEmailBody As String = ""
    Private mstrApiEmailSubject As String = ""

    ''' <summary>
    ''' Set once by LoadSMTPSettings. The settings of only one route are loaded, so changing this
    ''' afterwards sends through a route whose fields are still empty strings.
    ''' </summary>
    Public UseSMTP As Boolean
    ''' <summary>
    ''' Assigned only when SMTP composing, connecting or sending fails, and never cleared, so after
    ''' a success it may still hold an earlier message.
    ''' </summary>
    Public LastError As String

    Public Attachment As String = ""
    ''' <summary>
    ''' Created once per instance and reused. m_WebMail is recomposed on every SMTP send.
    ''' </summary>
    Private m_WebMail As SocketTools.MailMessage = New SocketTools.MailMessage()
    Private m_dnsClient As SocketTools.DnsClient = New SocketTools.DnsClient()
    WithEvents smtpClient As SocketTools.SmtpClient = New SocketTools.SmtpClient()

    Private bkgSendMail As New ComponentModel.BackgroundWorker

    Public Event SentSuccessfully(s As String)
    Public Event ErrorSending(s As String)


    Sub New()

        ' The library objects are initialized before any other use of them.
        smtpClient.Initialize("YOUR_SOCKETTOOLS_LICENSE_KEY")
        m_dnsClient.Initialize("YOUR_SOCKETTOOLS_LICENSE_KEY")
        m_WebMail.Initialize("YOUR_SOCKETTOOLS_LICENSE_KEY")

        bkgSendMail.WorkerReportsProgress = True
        bkgSendMail.WorkerSupportsCancellation = True

        ' The worker field is not declared WithEvents, so its handlers are attached here by hand.
        AddHandler bkgSendMail.DoWork, AddressOf bkgSendMail_DoWork
        AddHandler bkgSendMail.ProgressChanged, AddressOf bkgSendMail_ProgressChanged
        AddHandler bkgSendMail.RunWorkerCompleted, AddressOf bkgSendMail_RunWorkerCompleted

        ' Settings are read only here, so a change to them takes effect only in a new instance.
        LoadSMTPSettings()

    End Sub

    ''' <summary>
    ''' An EmailType of 0, which is also the default when the setting is missing, selects SMTP, and
    ''' any other value selects the database route. Only the chosen route's settings are read.
    ''' </summary>
    Private Sub LoadSMTPSettings()

        ' check for SMTP email
        If AppHost.AppHelpers.ReadSetting("Settings", "EmailType", 0) = 0 Then
            UseSMTP = True
        Else
            UseSMTP = False
        End If

        EmailRecipientsTo2 = AppHost.AppHelpers.ReadSetting("Settings", "EmailTo2", "")

        If UseSMTP Then

            mstrEmailServer = AppHost.AppHelpers.ReadSetting("Settings", "EmailServer", "").Trim
            mstrSMTPPort = AppHost.AppHelpers.ReadSetting("Settings", "EmailSMTPPort", 25).Trim
            mstrEmailUsername = AppHost.AppHelpers.ReadSetting("Settings", "EmailUsername", "").Trim
            mstrEmailFromAddress = AppHost.AppHelpers.ReadSetting("Settings", "EmailFromEmail", "").Trim
            mstrEmailFromName = AppHost.AppHelpers.ReadSetting("Settings", "EmailFrom", "LorreRio LiveStream").Trim ' dont want a blank from name
            ' The setting holds the password encrypted. Decrypt restores it before it reaches the
            ' SMTP client.
            mstrEmailPassword = (AppHost.AppHelpers.ReadSetting("Settings", "EmailPassword", "").Trim).ToString.Decrypt("Password")
            mblnEmailSSL = CBool(AppHost.AppHelpers.ReadSetting("Settings", "EmailSSL", False))
            EmailRecipientsTo = AppHost.AppHelpers.ReadSetting("Settings", "EmailTo", "")
            mblnEmailAuth = True
        Else
            ' 20170317 - API
            mstrApiServer = AppHost.AppHelpers.ReadSetting("Settings", "ApiServer", "")
            mstrApiUserName = AppHost.AppHelpers.ReadSetting("Settings", "ApiUser", "")
            mstrApiPassword = (AppHost.AppHelpers.ReadSetting("Settings", "ApiPassword", "").ToString.Trim).Decrypt("Password")

        End If

        mlngMultiStation = CInt(AppHost.AppHelpers.ReadSetting("Settings", "MultiStation", 0))

    End Sub

    ''' <summary>
    ''' On the SMTP route, the result is True if at least one recipient was sent. The loop stops at
    ''' the first connect or send failure, so with three recipients and a failure on the second, it
    ''' returns True and never tries the third. The database route returns True once the insert has
    ''' been issued.
    ''' </summary>
    Public Function SendEmail() As Boolean
        ' A Boolean value indicating if the message passed Recipient validation. Depending
        ' on the validation settings, this function may return False if one or more
        ' invalid recipient addresses are specified, or if no valid recipients
        ' addresses are specified.

        If UseSMTP Then

            If ComposeEmailMessage() Then ' If email server ok

                ' connect to the server and send the message.
                '==============================================================================================
                ' Send the message using the specified SMTP server. Note that if
                ' default connection options are used (typically SMTP on port 25)
                ' then remotePort would be set to the value specified by
                ' the constant SMTP_PORT_DEFAULT, and remoteOptions would be
                ' set to the value specified by the constant SMTP_OPTION_DEFAULT
                ' This code enables Secure Sockets Layers (SSL) and may require that the
                ' message be passed to a mailserver which supports this feature.
                '==============================================================================================
                Dim SentCount As Integer = 0
                Dim sFrom As String
                Dim sTo As String

                ' Each recipient of the composed message gets its own full cycle: reset,
                ' configure, connect, send and disconnect.
                For i As Integer = 0 To m_WebMail.Recipients - 1
                    sTo = m_WebMail.Recipient(i)

                    smtpClient.Reset() ' Reset the connection settings. No connection can be open

                    sFrom = m_WebMail.Sender
                    smtpClient.HostName = mstrEmailServer
                    smtpClient.RemotePort = CInt(mstrSMTPPort)

                    If mblnEmailAuth Then
                        smtpClient.UserName = mstrEmailUsername
                        smtpClient.Password = mstrEmailPassword
                    End If
                    If mblnEmailSSL Then
                        smtpClient.Secure = True
                    End If

                    smtpClient.Extended = True ' use ESMTP
                    ' Connect failed, so no connection is open and the loop exits without
                    ' disconnecting.
                    If Not smtpClient.Connect() Then
                        LastError = smtpClient.LastErrorString
                        Exit For
                    End If

                    ' Send the message to the specified recipient
                    If Not smtpClient.SendMessage(sFrom, sTo, m_WebMail.Message) Then
                        LastError = smtpClient.LastErrorString
                        smtpClient.Disconnect()
                        Exit For
                    End If

                    smtpClient.Disconnect() ' Disconnect from The SMTP server
                    SentCount += 1
                Next i

                If SentCount > 0 Then
                    Return True
                Else
                    Return False
                End If


            Else ' FROM CHECK
                Return False
            End If

        Else
            ' 20170317 change to API

            mstrApiEmailBody = EmailBody
            ApiRecipient = EmailRecipientsTo
            mstrApiEmailSubject = EmailSubject

            Dim sRecipientsTo As String
            ' For example, with EmailTo "a" and EmailTo2 "b", the row is addressed to "b".
            If EmailRecipientsTo2 = "" Then
                sRecipientsTo = EmailRecipientsTo
            Else
                sRecipientsTo = EmailRecipientsTo2
            End If

            'Create a sql command to insert into the emailcommands table
            Dim da As New DataAccess With {
                .Multistation = mlngMultiStation
            }
            ' The INSERT is built as literal text. Free-text values pass through FormatSQL before
            ' being quoted. The timestamp is taken in UTC.
            Dim strsql As String = "INSERT INTO [EmailCommands] ([EmailDateTime], [EmailMessage], [EmailSubject], [EmailTo], [Deleted], [HTML], [MultiStation],[Priority],[FromP1App]"
            strsql += ") VALUES ("
            strsql += "'" & da.FormatSQL(StringExtensions.SQLDateTime(DateTime.UtcNow, 1)) & "',"
            strsql += "'" & da.FormatSQL(EmailBody) & "',"
            strsql += "'" & da.FormatSQL(EmailSubject) & "',"
            strsql += "'" & da.FormatSQL(sRecipientsTo) & "',"
            strsql += "'0',"
            strsql += "'1',"
            strsql += "'" & mlngMultiStation & "',"
            ' CStr on the enum yields its underlying number, so Normal is stored as '3' and
            ' Highest as '0'.
            strsql += "'" & CStr(EmailMessagePriority) & "',"
            strsql += "'1'"
            strsql += ")"

            da.ExecuteSQL(strsql, 0)
            Return True


        End If

    End Function

    ''' <summary>
    ''' A call made while a send is still running is dropped silently, and no event is raised for
    ''' it.
    ''' </summary>
    Public Sub SendEmailAsync()
        If bkgSendMail.IsBusy <> True Then
            bkgSendMail.RunWorkerAsync()
        End If
    End Sub

    Private Sub bkgSendMail_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        If SendEmail() Then
            ' The progress value serves as a result code, 100 for success and 99 for failure, and
            ' ProgressChanged turns it back into an event.
            bkgSendMail.ReportProgress(100, LastError)
        Else
            bkgSendMail.ReportProgress(99, LastError)
        End If
    End Sub

    Private Sub bkgSendMail_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)

        If e.ProgressPercentage = 100 Then
            RaiseEvent SentSuccessfully(e.UserState)
        End If

        If e.ProgressPercentage = 99 Then
            RaiseEvent ErrorSending(e.UserState)
        End If
    End Sub

    Private Sub bkgSendMail_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' Completion carries no result of its own, because the outcome was already reported
        ' through ProgressChanged.
        bkgSendMail.Dispose()
    End Sub

    ''' <summary>
    ''' The sender is built as the configured name followed by the address in angle brackets. If
    ''' composing fails, LastError gets the mail object's error and False is returned, so SendEmail
    ''' sends nothing.
    ''' </summary>
    Private Function ComposeEmailMessage() As Boolean
        ' A Boolean value indicating if the message was successfully composed. Depending
        ' on the validation settings, this function may return False if one or more
        ' invalid recipient addresses are specified, or if no valid recipient addresses
        ' are specified.

        '==============================================================================================
        ' Compose the message headers and body. String values are automatically encoded,
        ' do not use Base64 or MIME encoding methods with this method.
        '==============================================================================================

        If Not m_WebMail.ComposeMessage(mstrEmailFromName & " <" & mstrEmailFromAddress & ">", EmailRecipientsTo, EmailRecipientsCC, EmailRecipientsBCC, EmailSubject, "", EmailBody) Then
            LastError = CStr(m_WebMail.LastError)
            ComposeEmailMessage = False
        Else
            '==============================================================================================
            ' If you wish to add headers or modify any of the standard headers
            ' which were automatically generated, set the properties below.
            ' us the AttachFile method to attach files to the message
            ' us the AttachData method to attach data to the message
            '==============================================================================================
            If Attachment <> "" Then
                m_WebMail.AttachFile(Attachment) ' attach the file to the email.
            End If

            ' Each enum name maps to a header value from 1, highest, to 5, lowest. This differs
            ' from the enum's own numbers, which start at 0 for Highest.
            Select Case EmailMessagePriority
                Case EnumMailMessagePriority.Lowest
                    m_WebMail.Priority = "5 (Lowest)"
                Case EnumMailMessagePriority.Low
                    m_WebMail.Priority = "4 (Low)"
                Case EnumMailMessagePriority.Normal
                    m_WebMail.Priority = "3 (Normal)"
                Case EnumMailMessagePriority.High
                    m_WebMail.Priority = "2 (High)"
                Case EnumMailMessagePriority.Highest
                    m_WebMail.Priority = "1 (Highest)"
            End Select

            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the KeyValue of the first Settings row whose Key matches through LIKE. It returns
    ''' Def when the query fails, finds no rows or raises an error, because On Error jumps to the
    ''' exit label while sSetting still holds Def.
    ''' </summary>
    Function GetDBSetting(Setting As String, Def As String, Optional MultiStation As Integer = 0) As String
        On Error GoTo GetDBSetting_Error

        Dim sSetting As String
        sSetting = Def

        Dim da As DataAccess

        da = New DataAccess With {
            .Multistation = MultiStation
        }

        Using ds As New DataSet
            If da.GetRecordset("SELECT * FROM [Settings] WHERE [Key] LIKE '" & da.FormatSQL(Setting) & "'", ds, False) Then
                If ds.Tables(0).Rows.Count > 0 Then

                    ' A null KeyValue makes CStr throw, which jumps to the error label and leaves
                    ' the default in place.
                    sSetting = CStr(ds.Tables(0).Rows(0).Item("KeyValue"))

                End If
            End If
        End Using

' Both the normal path and the error path reach this label, so LogError is called on every return.
GetDBSetting_Exit:
        On Error GoTo 0
        AppHost.AppHelpers.LogError(Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
        Return sSetting

GetDBSetting_Error:
        GoTo GetDBSetting_Exit

    End Function

    'Email Types
    Public Enum EmailMessageType
        SilenceDetected
        AudioReturned
        Custom
    End Enum

    ''' <summary>
    ''' These numbers are what the database route stores. No member has the value 1.
    ''' </summary>
    Public Enum EnumMailMessagePriority
        Highest = 0
        High = 2
        Normal = 3
        Low = 4
        Lowest = 5
    End Enum


    ''' <summary>
    ''' Appends the filled-in template to EmailBody rather than replacing it. The station name is
    ''' looked up only on the database route, so over SMTP %STATION% becomes empty and %STATION2%
    ''' becomes " ()". With StationName "North", %STATION2% becomes " (North)".
    ''' </summary>
    Public Sub EmailType(Type As EmailMessageType, Optional CustomMessage As String = "")

        Dim strFooter As String = "Sent from LorreRio LiveStream running on " & My.Computer.Name.ToUpper
        Dim strStationName As String = ""
        Dim strStationMulti As String = ""

        If UseSMTP = False Then
            strStationName = GetDBSetting("StationName", "", mlngMultiStation)
            strStationMulti = " (" & strStationName & ")"
        End If


        Select Case Type

            Case EmailMessageType.AudioReturned

                Dim thisMessage As String = AudioResources.ImageResources.EmailTemplate_AudioReturned
                thisMessage = thisMessage.Replace("%SUBJECT%", "Silence Monitor")
                thisMessage = thisMessage.Replace("%STATION%", strStationName)
                thisMessage = thisMessage.Replace("%STATION2%", strStationMulti)
                thisMessage = thisMessage.Replace("%PC%", My.Computer.Name.ToUpper)
                thisMessage = thisMessage.Replace("%TIME%", System.DateTime.Now.ToString.DisplayFormat2)
                thisMessage = thisMessage.Replace("%META%", AppHost.AppHelpers.CurrentTitle)
                thisMessage = thisMessage.Replace("%FOOTER%", strFooter)
                EmailBody = EmailBody & thisMessage

            Case EmailMessageType.SilenceDetected

                Dim thisMessage As String = AudioResources.ImageResources.EmailTemplate_Silence
                thisMessage = thisMessage.Replace("%SUBJECT%", "Silence Monitor")
                thisMessage = thisMessage.Replace("%STATION%", strStationName)
                thisMessage = thisMessage.Replace("%STATION2%", strStationMulti)
                thisMessage = thisMessage.Replace("%PC%", My.Computer.Name.ToUpper)
                thisMessage = thisMessage.Replace("%TIME%", System.DateTime.Now.ToString.DisplayFormat2)
                thisMessage = thisMessage.Replace("%META%", AppHost.AppHelpers.CurrentTitle)
                thisMessage = thisMessage.Replace("%FOOTER%", strFooter)
                EmailBody = EmailBody & thisMessage

            Case Else

                ' Custom and any other value use the test template, which fills %MESSAGE% with
                ' CustomMessage instead of the computer name, time and current title.
                Dim thisMessage As String = AudioResources.ImageResources.EmailTemplate_Test
                thisMessage = thisMessage.Replace("%SUBJECT%", "LorreRio LiveStream")
                thisMessage = thisMessage.Replace("%STATION%", strStationName)
                thisMessage = thisMessage.Replace("%STATION2%", strStationMulti)
                thisMessage = thisMessage.Replace("%MESSAGE%", CustomMessage)
                thisMessage = thisMessage.Replace("%FOOTER%", strFooter)
                EmailBody = EmailBody & thisMessage

        End Select

    End Sub

End Class
