' A Windows Forms row that shows one encoder: its description, an on/off switch, a status LED,
' current and peak listener counts, and a connection time that appears on hover. Turning the
' switch on starts a BackgroundWorker that calls Encoder.StartCasting with AppHelpers.MixerChannel
' and then idles until cancelled. Turning it off cancels the worker, and the worker's completion
' handler calls StopCasting. While the switch is on, a 250 ms timer redraws the LED and the
' uptime. Clicks on the row or its labels are raised again as ClickRow and DoubleClickRow, with
' the row itself as sender.
Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports AppHost

Public Class ctlEncoder

    ''' <summary>
    ''' ClickRow and DoubleClickRow always carry this row as sender, whichever child was clicked.
    ''' Encoder_On and Encoder_Off carry the switch as sender.
    ''' </summary>
    Public Event ClickRow(sender As Object, e As EventArgs)
    Public Event DoubleClickRow(sender As Object, e As EventArgs)
    Public Event Encoder_On(sender As Object, e As EventArgs)
    Public Event Encoder_Off(sender As Object, e As EventArgs)


    Public Property ID As Integer = 0
    Private _Description As String = ""
    Private _Stats As String = ""

    ''' <summary>
    ''' The property is untyped, so it holds Object. The setter also pushes the value to the Encoder
    ''' and to the name label, which keeps all three in step.
    ''' </summary>
    Public Property Description()
        Get
            Return _Description
        End Get
        Set(value)
            _Description = value
            Encoder.Description = value
            lblName.Text = value
        End Set
    End Property
    Public Property Stats()
        Get
            Return _Stats
        End Get
        Set(value)
            _Stats = value
        End Set
    End Property
    ''' <summary>
    ''' Declared WithEvents so that GotStats and Message are handled below. The control owns it and
    ''' disposes it when the handle is destroyed.
    ''' </summary>
    Public WithEvents Encoder As New Encoder
    Public ReadOnly Property CastingMixer As Integer
        Get
            Return Encoder.CastingMixer
        End Get
    End Property

    ''' <summary>
    ''' BackgroundColour is only captured in Load. If Selected is set to False before Load, the
    ''' row's BackColor becomes the default Color value.
    ''' </summary>
    Private _Selected As Boolean = False
    Private BackgroundColour As Color
    Public Property Selected() As Boolean
        Get
            Return _Selected
        End Get
        Set(ByVal value As Boolean)
            _Selected = value
            Me.BackColor = IIf(_Selected, ColorTranslator.FromHtml("#013757"), BackgroundColour)
        End Set
    End Property

    ''' <summary>
    ''' The getter reads the name label's colour. The setter colours the label and the switch but
    ''' never the control's own ForeColor.
    ''' </summary>
    Public Overrides Property ForeColor() As Color
        Get
            Return lblName.ForeColor
        End Get
        Set(ByVal value As Color)
            tglActive.ForeColor = value
            lblName.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' RefreshStatus resets this on every refresh in which the encoder is not connected. Uptime
    ''' therefore counts from the last refresh before the connection, which is at most one 250 ms
    ''' tick early.
    ''' </summary>
    Dim ConnectionStart As Date = Date.UtcNow
    Private CastingEncoder As Encoder

    ''' <summary>
    ''' Runs only while the switch is on. Each tick calls RefreshStatus.
    ''' </summary>
    Private WithEvents _ConnectionTimer As New Timer


    Private WithEvents CastingWorker As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Used as a one-shot one-second delay before the uptime line is hidden again.
    ''' </summary>
    Private WithEvents UptimeTimer As New System.Windows.Forms.Timer

    ''' <summary>
    ''' After each toggle this mirrors the switch's IsOn.
    ''' </summary>
    Public Active As Boolean = False

    ''' <summary>
    ''' Hovering over any part of the row while the switch is on cancels a pending hide. It lifts
    ''' the name from 25 to 16 so the uptime label fits below it.
    ''' </summary>
    Public Sub ShowUptime(sender As Object, e As EventArgs) Handles lblName.MouseEnter, CurrentListeners.MouseEnter, lblCurrentListeners.MouseEnter, PeakListeners.MouseEnter, lblPeakListeners.MouseEnter, pctStatus.MouseEnter, tglActive.MouseEnter, lblUptime.MouseEnter, MyBase.MouseEnter

        On Error Resume Next

        If tglActive.IsOn Then

            UptimeTimer.Enabled = False
            lblName.Top = 16
            lblUptime.Show()
        End If

    End Sub
    ''' <summary>
    ''' MouseLeave also fires when the cursor moves from one child control to another. So the hide
    ''' is scheduled only when the cursor is truly outside the client area, with the edges counted
    ''' as outside: on a 300-wide row, X = 300 hides. Turning the timer off and on again restarts
    ''' its full second.
    ''' </summary>
    Public Sub HideUptime(sender As Object, e As EventArgs) Handles lblName.MouseLeave, CurrentListeners.MouseLeave, lblCurrentListeners.MouseLeave, PeakListeners.MouseLeave, lblPeakListeners.MouseLeave, pctStatus.MouseLeave, tglActive.MouseLeave, lblUptime.MouseLeave, MyBase.MouseLeave

        On Error Resume Next

        If lblUptime.Visible Then
            Dim MousePosition As Point = Me.PointToClient(Cursor.Position)

            If MousePosition.X <= 0 Or MousePosition.Y <= 0 Or MousePosition.X >= Me.Width Or MousePosition.Y >= Me.Height Then
                UptimeTimer.Enabled = False
                UptimeTimer.Enabled = True
            End If

            Return
        End If

    End Sub


    ''' <summary>
    ''' The LED is green when the encoder is active and the switch is on, amber when the switch is
    ''' on but the encoder is not active, and red when the switch is off. The listener figures show
    ''' only while the switch is on.
    ''' </summary>
    Private Sub RefreshStatus(Optional ByVal Active As Boolean = False)
        Try
            pctStatus.Image = IIf(Encoder.IsActive AndAlso tglActive.IsOn, AudioResources.ImageResources.GreenLED, IIf(tglActive.IsOn, AudioResources.ImageResources.AmberLED, AudioResources.ImageResources.RedLED))


            lblCurrentListeners.Visible = tglActive.IsOn
            lblPeakListeners.Visible = tglActive.IsOn
            CurrentListeners.Visible = tglActive.IsOn
            PeakListeners.Visible = tglActive.IsOn

            If Encoder.IsActive AndAlso tglActive.IsOn Then
                Dim timeSpan = Date.UtcNow.Subtract(ConnectionStart)
                Dim tmp As String = ""
                ' Larger units appear only from the first non-zero unit down, and lower units then
                ' show even when zero. For example, 3605 seconds gives "1 Hour 0 Minutes 5
                ' Seconds", and 65 seconds gives "1 Minute 5 Seconds".
                If timeSpan.Days > 0 Then tmp &= timeSpan.Days & " Day" & If(timeSpan.Days <> 1, "s", "") & " "
                If timeSpan.Hours > 0 OrElse tmp <> "" Then tmp &= timeSpan.Hours & " Hour" & If(timeSpan.Hours <> 1, "s", "") & " "
                If timeSpan.Minutes > 0 OrElse tmp <> "" Then tmp &= timeSpan.Minutes & " Minute" & If(timeSpan.Minutes <> 1, "s", "") & " "
                tmp &= timeSpan.Seconds & " Second" & If(timeSpan.Seconds <> 1, "s", "")
                lblUptime.Text = "Connection Time: " & tmp

            Else

                ConnectionStart = Date.UtcNow
                lblUptime.Text = "Not Connected"

            End If
        Catch ex As Exception
            ' Errors are logged with the class and method name and are not rethrown, so a failed
            ' refresh leaves the row as it was.
            AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
        End Try
    End Sub


    ''' <summary>
    ''' Replaces the child control as sender with the row, so listeners can tell which row was
    ''' clicked.
    ''' </summary>
    Private Sub OnClickRow(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ClickRow(Me, e)
    End Sub

    Private Sub OnDoubleClickRow(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent DoubleClickRow(Me, e)
    End Sub

    Private Sub ctlEncoder_Load(sender As Object, e As EventArgs) Handles Me.Load
        BackgroundColour = Me.BackColor
        ' The listener figures start hidden because the switch starts off. They are hidden here, once
        ' the row has its width, so that under Mono they still follow their right anchor.
        lblCurrentListeners.Visible = tglActive.IsOn
        lblPeakListeners.Visible = tglActive.IsOn
        CurrentListeners.Visible = tglActive.IsOn
        PeakListeners.Visible = tglActive.IsOn
    End Sub
    Private Sub ctlEncoder_Click(sender As Object, e As EventArgs) Handles Me.Click
        OnClickRow(sender, e)
    End Sub


    ''' <summary>
    ''' Both gradients run vertically, at 90 degrees, so the first brush's 8 px width does not limit
    ''' the full-width fill. The top edge fades from faint white to clear, the bottom 8 px darkens
    ''' downward, and a 1 px dark line sits on the last pixel row.
    ''' </summary>
    Private Sub ctlEncoder_OnPaint(ByVal sender As Object, e As PaintEventArgs) Handles Me.Paint
        Try
            Dim ShadowSize As Single = 8

            Using Shadow = New LinearGradientBrush(New Rectangle(0, 0, ShadowSize, ShadowSize), Color.FromArgb(25, 255, 255, 255), Color.FromArgb(0, 255, 255, 255), 90.0F)
                e.Graphics.FillRectangle(Shadow, New Rectangle(0, 0, Me.Width, ShadowSize))
            End Using

            Using Shadow = New LinearGradientBrush(New Rectangle(0, Me.Height - ShadowSize, Me.Width, ShadowSize), Color.FromArgb(0, 0, 0, 0), Color.FromArgb(100, 0, 0, 0), 90.0F)
                e.Graphics.FillRectangle(Shadow, New Rectangle(0, Me.Height - ShadowSize, Me.Width, ShadowSize))
            End Using

            Using linePen As New Pen(ColorTranslator.FromHtml("#282828"), 1)
                e.Graphics.DrawLine(linePen, New Point(0, Me.Height - 1), New Point(Me.Width, Me.Height - 1))
            End Using

        Catch ex As Exception
            AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Every label and value in the row forwards its click and double click through OnClickRow and
    ''' OnDoubleClickRow, so the whole row behaves as one target.
    ''' </summary>
    Private Sub lblName_Click(sender As Object, e As EventArgs) Handles lblName.Click
        OnClickRow(sender, e)
    End Sub

    ''' <summary>
    ''' sender is Object, so refresh and ison are late-bound calls on the switch. A mixer channel of
    ''' 0 means no usable audio device, so the switch is set back off and casting never starts.
    ''' </summary>
    Private Sub tglActive_Toggled(sender As Object, e As EventArgs) Handles tglActive.Toggled

        Try
            sender.refresh()

            If AppHelpers.MixerChannel = 0 Then
                AppHelpers.WriteLog("Cannot start encoder '" & _Description & "' as there is en error with the selected audio device.", True, True)
                sender.ison = False
            Else

                Active = sender.ison
                If Active Then
                    ' RunWorkerAsync throws while the worker is still busy. The worker's
                    ' completion callback is posted to this thread, so the loop pumps messages
                    ' with DoEvents; without them IsBusy would not clear.
                    While CastingWorker.IsBusy
                        Application.DoEvents()
                    End While

                    CastingWorker.RunWorkerAsync()

                    RefreshStatus(True)
                    RaiseEvent Encoder_On(sender, e)
                Else
                    ' CancelAsync only sets CancellationPending, and the DoWork loop notices it
                    ' within about 100 ms. Waiting here lets RunWorkerCompleted call StopCasting
                    ' before Encoder_Off is raised.
                    CastingWorker.CancelAsync()

                    While CastingWorker.IsBusy
                        Application.DoEvents()
                    End While

                    RaiseEvent Encoder_Off(sender, e)
                End If
            End If

            ' The refresh timer follows the switch. When the switch is off, one last refresh shows
            ' the red LED, hides the listener figures and sets "Not Connected".
            _ConnectionTimer.Enabled = sender.ison
            If Not _ConnectionTimer.Enabled Then
                RefreshStatus()
            End If

            Active = sender.ison
        Catch ex As Exception
            AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
        End Try

    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DoubleBuffered = True

        ' The refresh interval is 250 ms. Cancellation and progress reporting are switched on
        ' below because the toggle handler and Encoder_Message depend on them.
        _ConnectionTimer.Interval = 250
        _ConnectionTimer.Enabled = False

        CastingWorker.WorkerSupportsCancellation = True
        CastingWorker.WorkerReportsProgress = True

        Encoder.DisableTimers()

        UptimeTimer.Interval = 1000
        UptimeTimer.Enabled = False
        ' 25 is the name label's resting position. ShowUptime moves it to 16, and the UptimeTimer
        ' tick puts it back.
        lblName.Top = 25

    End Sub


    Private Sub lblName_DoubleClick(sender As Object, e As EventArgs) Handles lblName.DoubleClick
        OnDoubleClickRow(sender, e)
    End Sub
    Private Sub ctlEncoder_HandleDestroyed(sender As Object, e As EventArgs) Handles MyBase.HandleDestroyed
        Try
            Encoder.Dispose()
        Catch ex As Exception
            AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
        End Try
    End Sub
    Private Sub ctlEncoder_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        OnDoubleClickRow(sender, e)
    End Sub
    Private Sub lblPeakListeners_Click(sender As Object, e As EventArgs) Handles lblPeakListeners.Click
        OnClickRow(sender, e)
    End Sub

    Private Sub lblPeakListeners_DoubleClick(sender As Object, e As EventArgs) Handles lblPeakListeners.DoubleClick
        OnDoubleClickRow(sender, e)
    End Sub

    ''' <summary>
    ''' Stats is passed ByRef, and a VB lambda cannot capture a ByRef parameter. So the counts are
    ''' copied into locals before BeginInvoke sets the labels on the control's thread. On a named
    ''' thread the labels are set directly.
    ''' </summary>
    Private Sub Encoder_GotStats(ByRef Stats As Encoder._Stats) Handles Encoder.GotStats

        Try
            If Threading.Thread.CurrentThread.Name = "" Then
                Dim CurrentValue As Integer = Stats.CurrentListeners
                Dim PeakValue As Integer = Stats.PeakListeners
                BeginInvoke(Sub()
                                CurrentListeners.Text = CurrentValue
                                PeakListeners.Text = PeakValue
                            End Sub)
            Else
                CurrentListeners.Text = Stats.CurrentListeners
                PeakListeners.Text = Stats.PeakListeners
            End If
        Catch ex As Exception
            AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
        End Try

    End Sub

    Private Sub Encoder_EncoderLogEvent(ByRef EventId As Integer) Handles Encoder.EncoderLogEvent

    End Sub

    Private Sub Encoder_EncoderEvent(ByRef EventId As Integer) Handles Encoder.EncoderEvent

    End Sub


    Private Sub _ConnectionTimer_Tick(sender As Object, e As EventArgs) Handles _ConnectionTimer.Tick
        RefreshStatus()
    End Sub
    Private Sub Encoder_Message(ByRef Message As String) Handles Encoder.Message
        ' =========================================================
        ' THE MESSAGE EVENT IS RAISES BY A DIFFERENT THREAD, TO BE
        ' SURE IT IS NOT CROSS-THREADING, DO THE FOLLOWING.
        ' =========================================================
        On Error Resume Next
        ' ReportProgress hands the text to CastingWorker_ProgressChanged, which writes the log. On
        ' Error Resume Next swallows any failure in either branch.
        If Threading.Thread.CurrentThread.Name = "" Then
            CastingWorker.ReportProgress(10, Message)
        Else
            AppHelpers.WriteLog(Message, True, True)
        End If
    End Sub

    ''' <summary>
    ''' StartCasting is called once. After that, the worker thread only sleeps in 100 ms steps until
    ''' cancellation is requested. If StartCasting throws, the error is logged and DoWork returns,
    ''' which still leads to RunWorkerCompleted.
    ''' </summary>
    Private Sub CastingWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles CastingWorker.DoWork
        ' Do some time-consuming work on this thread.
        Try
            Encoder.StartCasting(AppHelpers.MixerChannel)
            While Not CastingWorker.CancellationPending

                Threading.Thread.Sleep(100)

            End While

            ' If the thread has responded to the cancellation, drop out.
        Catch ex As Exception
            AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
        End Try
    End Sub

    Private Sub CastingWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) _
        Handles CastingWorker.ProgressChanged

        ' UserState is the message string that Encoder_Message passed to ReportProgress.
        AppHelpers.WriteLog(e.UserState, True, True)

    End Sub


    Private Sub CastingWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CastingWorker.RunWorkerCompleted

        ' Runs whether DoWork ended by cancellation or by an exception, so every started run of
        ' the worker is followed by StopCasting.
        Encoder.StopCasting()

    End Sub

    ''' <summary>
    ''' Disables itself so it fires once per scheduled hide, then restores the name label's position
    ''' and hides the uptime.
    ''' </summary>
    Private Sub UptimeTimer_Tick(sender As Object, e As EventArgs) Handles UptimeTimer.Tick
        UptimeTimer.Enabled = False
        lblName.Top = 25
        lblUptime.Hide()
    End Sub

    Private Sub lblUptime_Click(sender As Object, e As EventArgs) Handles lblUptime.Click
        OnClickRow(sender, e)
    End Sub

    Private Sub lblUptime_DoubleClick(sender As Object, e As EventArgs) Handles lblUptime.DoubleClick
        OnDoubleClickRow(sender, e)
    End Sub

    Private Sub lblCurrentListeners_Click(sender As Object, e As EventArgs) Handles lblCurrentListeners.Click
        OnClickRow(sender, e)
    End Sub

    Private Sub LblCurrentListeners_DoubleClick(sender As Object, e As EventArgs) Handles lblCurrentListeners.DoubleClick
        OnDoubleClickRow(sender, e)
    End Sub

    Private Sub CurrentListeners_Click(sender As Object, e As EventArgs) Handles CurrentListeners.Click
        OnClickRow(sender, e)
    End Sub

    Private Sub CurrentListeners_DoubleClick(sender As Object, e As EventArgs) Handles CurrentListeners.DoubleClick
        OnDoubleClickRow(sender, e)
    End Sub

    Private Sub PeakListeners_Click(sender As Object, e As EventArgs) Handles PeakListeners.Click
        OnClickRow(sender, e)
    End Sub

    Private Sub PeakListeners_DoubleClick(sender As Object, e As EventArgs) Handles PeakListeners.DoubleClick
        OnDoubleClickRow(sender, e)
    End Sub


    Private Sub OnKeyDown(sender As Object, e As KeyEventArgs) Handles tglActive.KeyDown
        ' Every key pressed while the switch has focus is marked handled, with no filtering by
        ' key.
        e.Handled = True
    End Sub
End Class
