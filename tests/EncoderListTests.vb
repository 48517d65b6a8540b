Imports GaltaVia

''' <summary>The main window's encoder list: add, edit, copy, delete, and the list kept in encoders.xml.</summary>
Public Class EncoderListTests

    ''' <summary>
    ''' Rows are taken in the panel's control order, which the assertions treat as the order they
    ''' were added.
    ''' </summary>
    Private Shared Function Rows(main As frmMainNew) As List(Of ctlEncoder)
        Return main.pnlEncoders.Controls.OfType(Of ctlEncoder)().ToList()
    End Function

    <Fact>
    Public Sub AddEditCopyDeleteAndTheListComesBackAfterARestart()
        Ui.Run(Sub()
                   Dim main As frmMainNew = Ui.StartProgram()
                   ' The handler is registered before cmdAdd is clicked because the dialog is
                   ' shown modally. It fills the fields and saves while the click is still in
                   ' progress.
                   Ui.WhenShown(Of frmEncoder)(Sub(f)
                                                   f.txtDescription.Text = "Studio One"
                                                   f.txtStreamURL.Text = "127.0.0.1"
                                                   f.spnPort.Value = 8000
                                                   f.cboServerType.SelectedIndex = 2
                                                   f.txtSID.Text = "live"
                                                   ' The path is typed without a trailing backslash.
                                                   ' The edit dialog and the reloaded row are both
                                                   ' expected to show it with one.
                                                   f.txtLogPath.Text = "D:\Logs"
                                                   Ui.Click(f.cmdSave)
                                               End Sub)
                   Ui.Click(main.cmdAdd)
                   Assert.Equal({"Studio One"}, Rows(main).Select(Function(r) CStr(r.Description)))
                   Assert.Equal("127.0.0.1:8000/live", Rows(main)(0).Encoder.StreamURL)

                   Dim seen As String = Nothing
                   Ui.WhenShown(Of frmEncoder)(Sub(f)
                                                   ' The three fields are joined with "|" so one
                                                   ' comparison checks them all. Cancel then leaves the
                                                   ' row unchanged.
                                                   seen = f.txtDescription.Text & "|" & f.txtSID.Text & "|" & f.txtLogPath.Text
                                                   Ui.Click(f.cmdCancel)
                                               End Sub)
                   ' Clicking a row selects it, and Edit, Copy and Delete then act on that
                   ' selected row.
                   Ui.Click(Rows(main)(0))
                   Ui.Click(main.cmdEdit)
                   Assert.Equal("Studio One|live|D:\Logs\", seen)

                   ' ShoutCast 1 takes no SID, so the copy's URL ends at the port.
                   Ui.WhenShown(Of frmEncoder)(Sub(f)
                                                   f.cboServerType.SelectedIndex = 0
                                                   Ui.Click(f.cmdSave)
                                               End Sub)
                   ' The copy dialog opens with the selected row's values. Switching to type index
                   ' 0 and saving adds a second row whose description gets " (Copy)" appended.
                   Ui.Click(main.cmdCopy)
                   Assert.Equal({"Studio One", "Studio One (Copy)"}, Rows(main).Select(Function(r) CStr(r.Description)))
                   Assert.Equal("127.0.0.1:8000", Rows(main)(1).Encoder.StreamURL)

                   Ui.Click(Rows(main)(1))
                   ' The Yes answer is queued before Delete is clicked because the confirmation
                   ' box is modal.
                   Ui.AnswerMessageBox(DialogResult.Yes)
                   Ui.Click(main.cmdDelete)
                   Assert.Equal({"Studio One"}, Rows(main).Select(Function(r) CStr(r.Description)))

                   Ui.CloseProgram(main)
               End Sub)
        Ui.Run(Sub()
                   ' With clean:=False the encoders.xml and settings written by the first run are
                   ' kept, so this list must be what was saved when the first run closed.
                   Dim main As frmMainNew = Ui.StartProgram(clean:=False)
                   Assert.Equal({"Studio One"}, Rows(main).Select(Function(r) CStr(r.Description)))
                   Assert.Equal("127.0.0.1:8000/live", Rows(main)(0).Encoder.StreamURL)
                   Assert.Equal("D:\Logs\", Rows(main)(0).Encoder.LogPath)
                   Ui.CloseProgram(main)
               End Sub)
        ' A row the list cannot take (here one without a description) still leaves the list shown.
        File.WriteAllText(Path.Combine(AppHost.AppHelpers.ModuleSetting("Encoders"), "encoders.xml"), "<Data><Encoder><StreamURL>127.0.0.1:8000</StreamURL></Encoder></Data>")
        Ui.Run(Sub()
                   Dim main As frmMainNew = Ui.StartProgram(clean:=False)
                   ' The file was overwritten above with a single row that has no description, and
                   ' the panel must still be visible.
                   Assert.True(main.pnlEncoders.Visible, "the encoder list stays hidden")
                   Ui.CloseProgram(main)
               End Sub)
    End Sub

End Class
