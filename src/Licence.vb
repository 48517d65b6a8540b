Imports AppHost
Imports SocketTools

''' <summary>
''' The program's licence check: asks the licence server named by the "LicenseServer" setting
''' (host:port) in the key=value&amp;... line protocol, through SocketWrench.
''' </summary>
Public Class Licence

    ''' <summary>
    ''' Product.ToString() is sent as license_product, so a member's name is part of the request.
    ''' </summary>
    Public Enum Products
        LiveStream
    End Enum

    Public Enum LicenseFunction
        ValidateLicense
    End Enum

    Public Property Product As Products
    Public Property ErrorCode As Integer
    Public Property ErrorDescription As String = ""
    ''' <summary>
    ''' Holds the raw host:port setting of the last attempt, which also appears in the connection
    ''' error text.
    ''' </summary>
    Public Property LastSeverUsed As String = ""
    Public Property HasALicense As Boolean
    Public Property LicenseText As String = "Not Licensed"

    ''' <summary>Sends the request and reads the answer; True only when the server grants a licence.</summary>
    Public Function Start(email As String, code As String, action As LicenseFunction, silent As Boolean) As Boolean
        ' Reset first, so a failed or unanswered call leaves the object reporting no licence.
        HasALicense = False
        LicenseText = "Not Licensed"
        LastSeverUsed = CStr(AppHelpers.ReadSetting("License", "LicenseServer", "localhost:1073"))
        ' A setting without a colon fails the Length check below; Val turns a non-numeric port
        ' into 0.
        Dim server As String() = LastSeverUsed.Split(":"c)
        Dim request As String = "license_validate&license_email=" & Uri.EscapeDataString(email) & "&license_code=" & Uri.EscapeDataString(code) &
            "&license_product=" & Product.ToString() & "&license_productversion=" & AppHelpers.GetVersion() & "&license_machine=" & My.Computer.Name.ToUpper()
        Dim reply As String = ""
        Using sock As New SocketWrench
            If server.Length < 2 OrElse Not sock.Connect(server(0), CInt(Val(server(1)))) Then
                ErrorCode = -1
                ErrorDescription = "Cannot reach the licence server " & LastSeverUsed & " " & sock.LastErrorString
                Return False
            End If
            ' The length passed is the character count of the line including CRLF.
            sock.Write(request & vbCrLf, request.Length + 2)
            Dim piece As String = ""
            Dim waitUntil As Date = Now.AddSeconds(5)
            ' Reads one character at a time until the reply ends with CRLF, the server disconnects
            ' or 5 seconds pass; a partial reply is still parsed below.
            Do While Not reply.EndsWith(vbCrLf) AndAlso sock.IsConnected AndAlso Now < waitUntil
                If sock.Read(piece, 1) > 0 Then reply &= piece
            Loop
            sock.Disconnect()
        End Using
        ' These defaults stay unless the reply carries errorcode or errortext, so a granted
        ' licence still reports ErrorCode -1 when the server omits them.
        ErrorCode = -1
        ErrorDescription = "No answer from the licence server"
        For Each pair As String In reply.Trim().Split("&"c)
            ' Splitting into at most two parts keeps any '=' inside a value; pairs without '=' are
            ' skipped.
            Dim kv As String() = pair.Split({"="c}, 2)
            If kv.Length < 2 Then Continue For
            Dim value As String = Uri.UnescapeDataString(kv(1))
            ' Keys match case-insensitively and unknown keys are ignored; for example,
            ' 'hasalicense=True&licensetext=Full%20Edition' sets HasALicense to True and
            ' LicenseText to 'Full Edition'.
            Select Case kv(0).ToLower()
                Case "hasalicense" : HasALicense = value.ToLower() = "true"
                Case "errorcode" : ErrorCode = CInt(Val(value))
                Case "errortext" : ErrorDescription = value
                Case "licensetext" : LicenseText = value
            End Select
        Next
        Return HasALicense
    End Function

End Class
