Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports Newtonsoft.Json

Namespace Global.AppHost

    ''' <summary>
    ''' The program's shared helpers and state: start-up options, settings, logging, folders, audio
    ''' handles, licence state and the small conversions the forms and the encoder share.
    ''' </summary>
    Public Module AppHelpers

#Region "Start-up and profile"

        ''' <summary>Set by /min on the command line.</summary>
        Public StartMinimised As Boolean

        ''' <summary>The profile name from /profile:N-name, lowercased; "" without a profile.</summary>
        Public ProfileName As String = ""

        ''' <summary>The profile (station) number from /profile:N-name.</summary>
        Public ProfileNumber As Integer

        Public UseProfile As Boolean

        ''' <summary>The settings key under the current user; profiles above 1 get "[N]" appended.</summary>
        Public RegistryPath As String = "SOFTWARE\LorreRio\LiveStream"

        ''' <summary>Replaces every occurrence of find in text, ignoring case when asked.</summary>
        Public Function ReplaceText(text As String, find As String, replacement As String, ignoreCase As Boolean) As String
            Return Microsoft.VisualBasic.Strings.Replace(text, find, replacement, 1, -1, If(ignoreCase, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Public Function IsDebugMode() As Boolean
            Return Debugger.IsAttached
        End Function

        ''' <summary>The program's version, e.g. "4.12.2023.0901".</summary>
        Public Function GetVersion() As String
            Return GetType(AppHelpers).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyInformationalVersionAttribute), False).Cast(Of Reflection.AssemblyInformationalVersionAttribute)().First().InformationalVersion
        End Function

        ''' <summary>Number formats with a decimal point, as the encoders' command lines need.</summary>
        Public Sub SetCulture()
            Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture("en-GB")
        End Sub

#End Region

#Region "Settings"

        ''' <summary>A value of RegistryPath\section under the current user, or the default when it is missing.</summary>
        Public Function ReadSetting(section As String, key As String, defaultValue As Object) As Object
            Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryPath & "\" & section)
                Dim value As Object = k?.GetValue(key)
                If value Is Nothing Then Return defaultValue
                ' Text with control characters (the DSP list) is kept as UTF-8 bytes.
                If TypeOf value Is Byte() Then Return Global.System.Text.Encoding.UTF8.GetString(DirectCast(value, Byte()))
                Return value
            End Using
        End Function

        ''' <summary>Stores a value as text; True and False as "1" and "0", which both CBool and Val read.</summary>
        Public Sub SaveSetting(section As String, key As String, value As Object)
            Dim text As String = If(TypeOf value Is Boolean, If(CBool(value), "1", "0"), CStr(value))
            Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(RegistryPath & "\" & section)
                If text.Any(Function(c) Char.IsControl(c)) Then
                    k.SetValue(key, Global.System.Text.Encoding.UTF8.GetBytes(text), RegistryValueKind.Binary)
                Else
                    k.SetValue(key, text)
                End If
            End Using
        End Sub

        Public Sub LoadFormPos(form As Form)
            Dim bounds As String = CStr(ReadSetting("Settings", "FormPos_" & form.Name, ""))
            Dim v As String() = bounds.Split(","c)
            If v.Length = 4 Then
                form.StartPosition = FormStartPosition.Manual
                form.Bounds = New Rectangle(CInt(v(0)), CInt(v(1)), CInt(v(2)), CInt(v(3)))
            End If
        End Sub

        Public Sub SaveFormPos(form As Form)
            If form.WindowState = FormWindowState.Normal Then
                SaveSetting("Settings", "FormPos_" & form.Name, form.Left & "," & form.Top & "," & form.Width & "," & form.Height)
            End If
        End Sub

#End Region

#Region "Logging"

        ''' <summary>Lines waiting for the log window; the main window's tmrLogMessage takes them.</summary>
        Public ReadOnly ProgramLog As New ConcurrentQueue(Of String)

        Private ReadOnly Logger As New Lazy(Of Global.GaltaVia.LoggingClass)(Function() New Global.GaltaVia.LoggingClass())

        ''' <summary>Writes a line to the program's log file and, when asked, to the log window.</summary>
        Public Sub WriteLog(text As String, sendToUI As Boolean, fromErrorHandler As Boolean)
            Logger.Value.LogMe(text, sendToUI, fromErrorHandler)
        End Sub

        ''' <summary>
        ''' Called as every method ends: logs the method's name and the error, only when one is set.
        ''' </summary>
        Public Sub LogError(procName As String, Optional sendToUI As Boolean = False, Optional extra As String = "", Optional fromErrorHandler As Boolean = False)
            If Err.Number <> 0 Then
                WriteLog(procName & ": " & Err.Description & If(extra = "", "", " " & extra), sendToUI, True)
            End If
        End Sub

        Public Sub ShowMessage(text As String, caption As String)
            MessageBox.Show(text, caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

#End Region

#Region "Folders and files"

        ''' <summary>The program's folder for a module's files (Encoders, License, HttpServer), made when missing.</summary>
        Public Function ModuleSetting(name As String) As String
            Dim folder As String = Application.StartupPath & "\" & name
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            Return folder
        End Function

        ''' <summary>A log file path that is not taken yet: "-1", "-2" ... is added before the extension.</summary>
        Public Function PrepareFilename(fileName As String) As String
            Dim result As String = fileName
            Dim n As Integer = 0
            While File.Exists(result)
                n += 1
                result = Path.ChangeExtension(fileName, Nothing) & "-" & n & Path.GetExtension(fileName)
            End While
            Return result
        End Function

        ''' <summary>
        ''' Fills {format} tokens with the date shifted by dateAdd hours (interval 0) or days (1), e.g.
        ''' "news-{yyyyMMdd-HH}.mp3".
        ''' </summary>
        Public Function ApplyDateToFileName(fileName As String, dateAdd As String, interval As String) As String
            Dim shift As Double = Val(dateAdd)
            Dim stamp As Date = If(Val(interval) = 1, Now.AddDays(shift), Now.AddHours(shift))
            Return Regex.Replace(fileName, "\{([^}]+)\}", Function(m) stamp.ToString(m.Groups(1).Value))
        End Function

        ''' <summary>Joins words(first) to words(last) with separator; last -1 means to the end.</summary>
        Public Function Space_Pop(words As String(), separator As String, first As Integer, last As Integer) As String
            If last < 0 Then last = words.Length - 1
            Return String.Join(separator, words, first, last - first + 1)
        End Function

#End Region

#Region "Stream URLs"

        ''' <summary>"host:port,sid" with the SID as a path, so it parses as a URI.</summary>
        Public Function EncodeURL(url As String) As String
            Return url.Trim().Replace(",", "/")
        End Function

        ''' <summary>The host alone, without protocol, port, SID or mount.</summary>
        Public Function RemoveProtoAndPath(url As String) As String
            Dim host As String = Regex.Replace(url.Trim(), "^[a-z]+://", "", RegexOptions.IgnoreCase)
            Return host.Split(":"c, "/"c, ","c)(0)
        End Function

        ''' <summary>The port of "host:port", "host:port,sid" or "host:port/mount"; "" without one.</summary>
        Public Function GetIPPort(url As String) As String
            Dim m As Match = Regex.Match(Regex.Replace(url.Trim(), "^[a-z]+://", "", RegexOptions.IgnoreCase), ":(\d+)")
            Return If(m.Success, m.Groups(1).Value, "")
        End Function

        ''' <summary>The SID after "," or the mount after "/" (without its slash), whatever the server type.</summary>
        Public Function GetDIR(url As String, serverType As Integer) As String
            Dim rest As String = Regex.Replace(url.Trim(), "^[a-z]+://", "", RegexOptions.IgnoreCase)
            Dim i As Integer = rest.IndexOfAny({","c, "/"c})
            Return If(i < 0, "", rest.Substring(i + 1))
        End Function

#End Region

#Region "Schedule"

        ''' <summary>
        ''' The weekly log schedule, Monday first, by hour: from JSON (a 7 x 24 array) or from 168 "0"/"1"
        ''' characters as WeekdayGrid gives them. Anything else means every hour.
        ''' </summary>
        Public Function ParseLogSchedule(text As Object) As Boolean(,)
            Dim s As String = CStr(text).Trim()
            Dim schedule(6, 23) As Boolean
            If s.StartsWith("[") Then
                Dim parsed As Boolean(,) = JsonConvert.DeserializeObject(Of Boolean(,))(s)
                If parsed.GetLength(0) = 7 AndAlso parsed.GetLength(1) = 24 Then Return parsed
            End If
            For i As Integer = 0 To 167
                schedule(i \ 24, i Mod 24) = s.Length <> 168 OrElse s(i) = "1"c
            Next
            Return schedule
        End Function

#End Region

#Region "Audio"

        ''' <summary>The DSP mix and the dry mix of the input; 0 while there is no audio device.</summary>
        Public MixerChannel As Integer
        Public MixerChannelNoDsp As Integer
        Public SampleRate As Integer = 44100
        Public SSINI As Integer
        Public LeftLvl As Integer
        Public RightLvl As Integer
        Public bSilence As Boolean
        ''' <summary>The last title sent to the streams.</summary>
        Public CurrentTitle As String = ""
        ''' <summary>While set, encoders read their listener statistics.</summary>
        Public DisplayOnAir As Boolean = True

        ''' <summary>The enabled Winamp DSP plug-ins of the "DSPs" setting that exist.</summary>
        Public ReadOnly DspPlugins As New List(Of String)

        Public Sub StartDsp()
            DspPlugins.Clear()
            For Each record As String In CStr(ReadSetting("Settings", "DSPs", "")).Split(Chr(0))
                Dim fields As String() = record.Split(Chr(1))
                If fields.Length > 2 AndAlso Val(fields(0)) <> 0 AndAlso File.Exists(fields(2)) Then DspPlugins.Add(fields(2))
            Next
        End Sub

        Public Sub StopDsp()
            DspPlugins.Clear()
        End Sub

        Public Sub CreateDsp()
            StartDsp()
        End Sub

        ''' <summary>The group a plug-in belongs to: the folder it sits in below "modules", else "".</summary>
        Public Function GetDspGroup(dllPath As String) As String
            Dim folder As String = Path.GetFileName(Path.GetDirectoryName(dllPath))
            Return If(String.Equals(folder, "modules", StringComparison.OrdinalIgnoreCase) OrElse folder Is Nothing, "", folder)
        End Function

        ''' <summary>Servers and clients take no throttle here; kept for the callers' bookkeeping.</summary>
        Public Function SetServerThrottle(handle As Integer, maxClients As UInteger, rate As UInteger) As Boolean
            Return handle <> 0
        End Function

#End Region

#Region "Licence"

        ''' <summary>True selects the licence through LorreRio Monitor (ProLicense) instead of Licence.</summary>
        Public Function IsLmMode() As Boolean
            Return CBool(ReadSetting("License", "LMMode", False))
        End Function

        Public g_License As Global.GaltaVia.Licence
        Public g_ProLicense As Global.GaltaVia.ProLicense
        Public g_Licensed As Boolean

        ''' <summary>No demo period is granted, so without a licence it is over.</summary>
        Public Function IsDemoPeriodOver() As Boolean
            Return True
        End Function

        ''' <summary>Without a licence the demo tone goes into the stream every ten minutes.</summary>
        Public Function SampleToneDue() As Boolean
            Static lastTone As Date = Date.MinValue
            If g_Licensed OrElse Not IsDemoPeriodOver() OrElse Now < lastTone.AddMinutes(10) Then Return False
            lastTone = Now
            Return True
        End Function

#End Region

#Region "Main window"

        Public g_OnAirSlots As Integer
        Public g_LevelsSuspended As Boolean
        Public ReadOnly g_LevelMonitor As New Global.GaltaVia.LevelMonitor

        Public Sub PaintGradient(sender As Object, e As PaintEventArgs, colorTop As Color, colorBottom As Color)
            Dim area As Rectangle = CType(sender, Control).ClientRectangle
            If area.Width <= 0 OrElse area.Height <= 0 Then Return
            Using brush As New Drawing2D.LinearGradientBrush(area, colorTop, colorBottom, 90.0F)
                e.Graphics.FillRectangle(brush, area)
            End Using
        End Sub

#End Region

    End Module

    ''' <summary>The registered window message the program answers to; kept by its name.</summary>
    Public NotInheritable Class WindowsMessaging
        Public Shared Property MessageName As String
        Public Shared Sub Initialize(name As String)
            MessageName = name
        End Sub
    End Class

End Namespace
