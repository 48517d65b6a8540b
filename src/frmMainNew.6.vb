Imports Un4seen.Bass
Imports System.Net.Sockets
Imports Newtonsoft


Partial Public Class frmMainNew
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub OnServerConnect(sender As Object, e As SocketTools.InternetServer.ConnectEventArgs)
        ' Any error from Accept is discarded, so a failed accept leaves no trace here.
        On Error Resume Next
        TCPServer.Accept(e.Handle, SocketTools.InternetServer.AcceptOptions.Suspended)
    End Sub

    Private Class ListItem
        Private m_Name As String
        Private m_Code As Integer

        Public Sub New(name As String, code As Integer)
            m_Name = name
            m_Code = code
        End Sub

        ''' <summary>
        ''' List controls show this name; the numeric code is read back through GetValue.
        ''' </summary>
        Overrides Function ToString() As String
            ToString = m_Name
        End Function

        Public Function GetValue() As Integer
            GetValue = m_Code
        End Function

    End Class

End Class
