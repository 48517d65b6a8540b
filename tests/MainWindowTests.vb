Imports System.Reflection

''' <summary>The main window as the program's own start (My.MyApplication) creates it.</summary>
Public Class MainWindowTests

    <Fact>
    Public Sub StartPathOpensMainWindowWithItsEightToolbarButtons()
        Dim app As New GaltaVia.My.MyApplication()
        app.GetType().GetMethod("OnCreateMainForm", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(app, Nothing)
        Dim main As Form = app.GetType().GetProperty("MainForm", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(app)

        Assert.IsType(Of GaltaVia.frmMainNew)(main)
        Dim captions = main.Controls.Find("pnlControl", False).Single().Controls.OfType(Of GaltaVia.AppButton)().Select(Function(b) b.Text).OrderBy(Function(t) t)
        Assert.Equal({"Add Encoder", "Copy Encoder", "Delete Encoder", "Edit Encoder", "Log", "Settings", "Start All Encoders", "Stop All Encoders"}, captions)
        main.Dispose()
    End Sub

End Class
