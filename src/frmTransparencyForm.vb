''' <summary>
''' The borderless overlay shown beside the tray while the main window is hidden there.
''' </summary>
Public Class frmTransparencyForm
    Inherits Form

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        Opacity = 0.85
        BackColor = Color.FromArgb(32, 32, 32)
        Size = New Size(1, 1)
    End Sub

End Class
