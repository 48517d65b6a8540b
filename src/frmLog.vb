' Keeps a window of log lines: each call inserts text at a given position, trims the list to 1000
' entries and, when following is on, selects and scrolls to the new line. UpdateLogWindow does
' this on the caller's thread, while InvokeUpdateLogWindow queues the same steps onto the form's
' thread with BeginInvoke. A user close only hides the form.
Imports AppHost

Public Class frmLog

    Public Sub UpdateLogWindow(ByVal sPos As Integer, ByVal sText As String)
        On Error GoTo ErrHandler

        Me.lstLog.Items.Insert(sPos, sText)

        ' Drops the last item, so if lines are inserted at position 0 the oldest goes; the 1001st
        ' insert leaves 1000.
        If Me.lstLog.Items.Count > 1000 Then
            Me.lstLog.Items.RemoveAt(Me.lstLog.Items.Count - 1)
        End If

        If Me.tglFollowLog.IsOn Then
            Me.lstLog.SelectedIndex = sPos
            Me.lstLog.TopIndex = sPos
        End If


        Exit Sub
ErrHandler:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    Public Sub InvokeUpdateLogWindow(ByVal sPos As Integer, ByVal sText As String)
        On Error GoTo ErrHandler
        ' BeginInvoke returns at once, so errors raised later inside this lambda are not caught by
        ' this method's handler.
        Me.BeginInvoke(New Action(Sub()
                                      Me.lstLog.Items.Insert(sPos, sText)

                                      If Me.lstLog.Items.Count > 1000 Then
                                          Me.lstLog.Items.RemoveAt(Me.lstLog.Items.Count - 1)
                                      End If

                                      If Me.tglFollowLog.IsOn Then
                                          Me.lstLog.SelectedIndex = sPos
                                          Me.lstLog.TopIndex = sPos
                                      End If
                                  End Sub))
        Exit Sub
ErrHandler:
        AppHelpers.LogError(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & System.Reflection.MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub


    Private Sub frmLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AppHelpers.LoadFormPos(Me)
        ' The value is read back from the text that tglFollowLog_Toggled stores with CStr.
        Me.tglFollowLog.IsOn = CBool(AppHelpers.ReadSetting("Settings", "FollowLog", False))
    End Sub

    Private Sub frmLog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        AppHelpers.SaveFormPos(Me)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Hide()
    End Sub

    Private Sub frmLog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Other close reasons, such as application shutdown, still close the form and save its
        ' position.
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
        End If
    End Sub

    Private Sub tglFollowLog_Toggled(sender As Object, e As EventArgs) Handles tglFollowLog.Toggled
        AppHelpers.SaveSetting("Settings", "FollowLog", CStr(Me.tglFollowLog.IsOn))
    End Sub
End Class
