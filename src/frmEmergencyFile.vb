''' <summary>
''' Dialog for an emergency-file date offset: loading fills the spin value and increment choice from
''' saved settings (both default 0), SimpleButton1 writes both back and closes, and cmdSave closes
''' without writing anything.
''' </summary>
Public Class frmEmergencyFile

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Me.Close()

    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        AppHost.AppHelpers.SaveSetting("Settings", "EmergencyFileDateAdd", CStr(spnValue.Value))
        AppHost.AppHelpers.SaveSetting("Settings", "EmergencyFileDateAddInterval", CStr(rboIncrement.SelectedIndex))

        Me.Close()
    End Sub

    Private Sub frmEmergencyFile_Load(sender As Object, e As EventArgs) Handles Me.Load
        spnValue.Value = CDec(AppHost.AppHelpers.ReadSetting("Settings", "EmergencyFileDateAdd", "0"))
        rboIncrement.SelectedIndex = CInt(AppHost.AppHelpers.ReadSetting("Settings", "EmergencyFileDateAddInterval", "0"))

    End Sub
End Class
