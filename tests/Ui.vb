Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test code on a thread of its own with a WinForms message loop, as the program's UI thread
''' runs; Wait pumps messages so timers, BeginInvoke and worker progress arrive.
''' </summary>
Public Module Ui

    Sub New()
        ' Mono waits at exit for background workers to end, and the encoders' never do.
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Environment.Exit(Environment.ExitCode)
        ThreadPool.SetMinThreads(100, 100)
        ' The tests keep their settings apart from a user's.
        AppHost.AppHelpers.RegistryPath = "SOFTWARE\LorreRio\LiveStreamTests"
    End Sub

    Public Sub Run(body As Action)
        Dim failure As Exception = Nothing
        Dim lastLog As String() = {}
        Dim t As New Thread(Sub()
                                ' Mono's WinForms context posts to one control made on the first UI thread;
                                ' each test's UI thread gets its own, as the program's single thread has.
                                Dim marshal As New Control()
                                marshal.CreateControl()
                                GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", BindingFlags.Static Or BindingFlags.NonPublic)?.SetValue(Nothing, marshal)
                                SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                Try
                                    body()
                                Catch ex As Exception
                                    failure = ex
                                    lastLog = LogLines().Take(12).ToArray()
                                    For Each main In Application.OpenForms.OfType(Of GaltaVia.frmMainNew)().ToList()
                                        CloseProgram(main)
                                    Next
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("UI test did not finish")
        If failure IsNot Nothing Then Throw New Exception(failure.Message & vbLf & "Log: " & String.Join(vbLf, lastLog), failure)
    End Sub

    ''' <summary>Starts the main window as the program does (My.MyApplication), with fresh settings and encoder list.</summary>
    Public Function StartProgram(Optional clean As Boolean = True, Optional settings As String = "") As GaltaVia.frmMainNew
        If clean Then
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(AppHost.AppHelpers.RegistryPath, False)
            File.Delete(Path.Combine(AppHost.AppHelpers.ModuleSetting("Encoders"), "encoders.xml"))
        End If
        ' "Key=Value;Key=Value" in the "Settings" section, as the Settings dialog stores them.
        For Each pair In settings.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            AppHost.AppHelpers.SaveSetting("Settings", pair.Split("="c)(0), pair.Substring(pair.IndexOf("="c) + 1))
        Next
        Dim app As New GaltaVia.My.MyApplication()
        app.GetType().GetMethod("OnCreateMainForm", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(app, Nothing)
        Dim main As GaltaVia.frmMainNew = app.GetType().GetProperty("MainForm", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(app)
        main.Show()
        Pump(0.5)
        Return main
    End Function

    ''' <summary>Closes the main window as the program does at exit, without the question.</summary>
    Public Sub CloseProgram(main As GaltaVia.frmMainNew)
        main.CloseProgramRoutine()
        main.Dispose()
    End Sub

    ''' <summary>Adds an encoder through the Add Encoder dialog, as a user does.</summary>
    Public Function AddEncoder(main As GaltaVia.frmMainNew, description As String, host As String, port As Integer, serverType As Integer, sid As String, password As String, Optional castAs As Integer = 0) As GaltaVia.ctlEncoder
        WhenShown(Of GaltaVia.frmEncoder)(Sub(f)
                                              f.txtDescription.Text = description
                                              f.txtTitle.Text = description & " stream"
                                              f.txtGenre.Text = "Test Genre"
                                              f.txtStreamURL.Text = host
                                              f.spnPort.Value = port
                                              f.cboServerType.SelectedIndex = serverType
                                              f.txtSID.Text = sid
                                              f.txtPassword.Text = password
                                              f.cboEncodeType.SelectedIndex = castAs
                                              f.cboBitrate.Text = "128"
                                              Click(f.cmdSave)
                                          End Sub)
        Click(main.cmdAdd)
        Return main.pnlEncoders.Controls.OfType(Of GaltaVia.ctlEncoder)().Last()
    End Function

    ''' <summary>The program's log window lines, newest first.</summary>
    Public Function LogLines() As String()
        Return GaltaVia.My.MyProject.Forms.frmLog.lstLog.Items.Cast(Of String)().ToArray()
    End Function

    ''' <summary>Sends a line to a local TCP port; the reply, or "" when none comes within 2 s.</summary>
    Public Function Send(port As Integer, line As String) As String
        Using client As New Net.Sockets.TcpClient("127.0.0.1", port)
            client.ReceiveTimeout = 2000
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(line & vbCrLf)
            client.GetStream().Write(bytes, 0, bytes.Length)
            Dim reply(1023) As Byte
            Try
                Return Text.Encoding.UTF8.GetString(reply, 0, client.GetStream().Read(reply, 0, reply.Length))
            Catch ex As IOException
                Return ""
            End Try
        End Using
    End Function

    ''' <summary>Sends a line from another thread while this one pumps messages; the reply.</summary>
    Public Function SendWhilePumping(port As Integer, line As String) As String
        Dim reply As String = Nothing
        Dim sender As New Thread(Sub() reply = Send(port, line))
        sender.Start()
        Wait(Function() Not sender.IsAlive, 5)
        Return reply
    End Function

    ''' <summary>Pumps messages until the condition holds; False after the time-out.</summary>
    Public Function Wait(condition As Func(Of Boolean), Optional seconds As Double = 10) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        Loop While Now < until
        Return False
    End Function

    Public Sub Pump(seconds As Double)
        Wait(Function() False, seconds)
    End Sub

    ''' <summary>Once a form of type T is shown (e.g. a modal dialog), runs action on it.</summary>
    Public Sub WhenShown(Of T As Form)(action As Action(Of T))
        Dim watcher As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler watcher.Tick, Sub()
                                     Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                     If f Is Nothing Then Return
                                     watcher.Stop()
                                     action(f)
                                 End Sub
        watcher.Start()
    End Sub

    ''' <summary>Answers the next message box with the given result.</summary>
    Public Sub AnswerMessageBox(result As DialogResult)
        Dim watcher As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler watcher.Tick, Sub()
                                     Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm" AndAlso x.Visible)
                                     If f Is Nothing Then Return
                                     watcher.Stop()
                                     f.DialogResult = result
                                 End Sub
        watcher.Start()
    End Sub

    ''' <summary>Raises a control's Click as a user's click does.</summary>
    Public Sub Click(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
    End Sub

    Public Function Field(Of T)(owner As Object, name As String) As T
        Return CType(owner.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase).GetValue(owner), T)
    End Function

End Module
