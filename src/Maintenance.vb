' Deletes old files on a background thread and logs each removal. StartMaintenance hooks the
' worker's events and starts it. The work routine clears old log files from the Logs-LiveStream
' folder and, if LogDaysDelete is on, audio files under LogPath. ClearFiles calls DeleteOlderThan,
' which deletes files and returns their paths joined by "}". ClearFiles then reports each path as
' progress code 1, and Maintenance_changed writes it to the log; errors arrive as code 99.
Imports AppHost
Imports System.ComponentModel

Public Class Maintenance
    Private BGW_Maintenance As BackgroundWorker
    Sub New()
        BGW_Maintenance = New BackgroundWorker
    End Sub
    Public Sub StartMaintenance()
        On Error Resume Next
        BGW_Maintenance.WorkerReportsProgress = True
        BGW_Maintenance.WorkerSupportsCancellation = True
        AddHandler BGW_Maintenance.DoWork, AddressOf Maintenance_doWork
        AddHandler BGW_Maintenance.ProgressChanged, AddressOf Maintenance_changed
        AddHandler BGW_Maintenance.RunWorkerCompleted, AddressOf Maintenance_completed
        BGW_Maintenance.RunWorkerAsync()
    End Sub
    Private Sub Maintenance_doWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        On Error Resume Next
        BGW_Maintenance.ReportProgress(0)
        ' No day count is passed, so ClearFiles' 30-day default applies whatever LogDaysDelete
        ' says.
        ClearFiles(Application.StartupPath & "\Logs-LiveStream", "*.log")
        If ReadSetting("Settings", "LogDaysDelete", True) = True Then
            ClearFiles(ReadSetting("Settings", "LogPath", ""), "*.mp3", ReadSetting("Settings", "LogDaysDeleteValue", 42))
            ClearFiles(ReadSetting("Settings", "LogPath", ""), "*.m4a", ReadSetting("Settings", "LogDaysDeleteValue", 42))
            ClearFiles(ReadSetting("Settings", "LogPath", ""), "*.ogg", ReadSetting("Settings", "LogDaysDeleteValue", 42))
            ClearFiles(ReadSetting("Settings", "LogPath", ""), "*.opus", ReadSetting("Settings", "LogDaysDeleteValue", 42))
            ClearFiles(ReadSetting("Settings", "LogPath", ""), "*.wav", ReadSetting("Settings", "LogDaysDeleteValue", 42))
        End If
    End Sub
    Private Sub Maintenance_changed(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
        On Error Resume Next
        If e.ProgressPercentage = 0 Then
            WriteLog("Maintenance: Started", True, False)
        End If
        If e.ProgressPercentage = 1 Then
            WriteLog("Maintenance: File Deleted: " & e.UserState, True, False)
        End If
        If e.ProgressPercentage = 100 Then
            WriteLog("Maintenance: Completed", True, False)
        End If
        If e.ProgressPercentage = 99 Then
            WriteLog("Clear File Error: " & e.UserState, True, False)
        End If
    End Sub
    Private Sub Maintenance_completed(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        On Error Resume Next
        WriteLog("Maintenance: Completed", True, False)
        Exit Sub
    End Sub
    Private Function DeleteOlderThan(sDirectory As String, Optional sFilter As String = "*.*", Optional iDays As Integer = 365) As Object
        On Error GoTo lERROR
        '### Define file counter 
        Dim lCounter As Long = 0
        Dim arReturn() As String = {"0", "0"}
        Dim strData As String = "}"
        For Each foundFile As System.IO.FileInfo In From _file In New System.IO.DirectoryInfo(sDirectory).GetFiles(sFilter) Order By _file.LastWriteTime
            ' Both sides use the same zero-padded, year-first format, so comparing the strings
            ' orders them like the times. With iDays 42, a file written 43 days ago sorts lower
            ' and is deleted.
            If foundFile.LastWriteTime.ToString("yyyy-MM-dd HH:mm:ss") < DateAdd(DateInterval.Day, -iDays, DateTime.Now).ToString("yyyy-MM-dd HH:mm:ss") Then
                My.Computer.FileSystem.DeleteFile(foundFile.FullName)
                lCounter = lCounter + 1
                ' A "}" follows each path, so two deletions give "}C:\a.log}C:\b.log}". With no
                ' deletions the pair stays {"0","0"}.
                strData = strData & foundFile.FullName & "}"
                arReturn(0) = lCounter
                arReturn(1) = strData
            End If
        Next foundFile
        Return arReturn
' Failures report code 99 and still return the paths gathered so far.
lERROR:
        BGW_Maintenance.ReportProgress(99, Err.Description)
        Return arReturn
    End Function
    Private Sub ClearFiles(Directory As String, Filter As String, Optional Days As Integer = 30)
        On Error Resume Next
        If My.Computer.FileSystem.DirectoryExists(Directory) Then
            Dim arrCounter() As String = DeleteOlderThan(Directory, Filter, Days)
            If arrCounter(1) <> "" Then
                ' A "0" result passes both checks but is empty once its first character is
                ' removed, so nothing gets reported.
                If arrCounter(1) <> "}" Then
                    arrCounter(1) = arrCounter(1).Remove(0, 1)
                    Dim Datas() = arrCounter(1).Split("}")
                    Dim Counter As Integer = 0
                    ' The trailing "}" leaves an empty last element, and stopping at UBound skips
                    ' it: "a}b}" reports only a and b.
                    Do Until Counter = UBound(Datas)
                        BGW_Maintenance.ReportProgress(1, Datas(Counter))
                        Counter = Counter + 1
                    Loop
                End If
            End If
        End If
    End Sub
End Class
