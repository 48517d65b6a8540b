Imports System.Net
Imports System.Net.Sockets

''' <summary>Small local peers for the tests: an SMTP sink that keeps each message, and a line listener.</summary>
Public Class LocalPeers

    ''' <summary>Accepts SMTP on 127.0.0.1:port and keeps each message's envelope and text.</summary>
    Public Class SmtpSink
        Implements IDisposable
        Private ReadOnly _listener As TcpListener
        ''' <summary>
        ''' A concurrent queue is used because the accept thread adds messages while the test thread
        ''' reads them.
        ''' </summary>
        Public ReadOnly Messages As New Concurrent.ConcurrentQueue(Of String)

        Public Sub New(port As Integer)
            _listener = New TcpListener(IPAddress.Loopback, port)
            ' Listening starts before the thread does, so a client can connect as soon as the
            ' constructor returns.
            _listener.Start()
            Dim t As New Threading.Thread(Sub()
                                              Try
                                                  Do
                                                      ' Clients are served one at a time, and each session
                                                      ' runs to QUIT or disconnect before the next is
                                                      ' accepted.
                                                      Using client As TcpClient = _listener.AcceptTcpClient()
                                                          Dim s As NetworkStream = client.GetStream()
                                                          Dim r As New StreamReader(s)
                                                          Dim w As New StreamWriter(s) With {.NewLine = vbCrLf, .AutoFlush = True}
                                                          Dim mail As New Text.StringBuilder
                                                          w.WriteLine("220 sink")
                                                          Do
                                                              Dim line As String = r.ReadLine()
                                                              ' Commands are compared exactly, in upper case, with
                                                              ' nothing after them.
                                                              If line Is Nothing OrElse line = "QUIT" Then Exit Do
                                                              ' Lines other than DATA go into the same builder, so
                                                              ' each stored message begins with its envelope
                                                              ' commands followed by the message text.
                                                              If line = "DATA" Then
                                                                  w.WriteLine("354 go")
                                                                  Do
                                                                      line = r.ReadLine()
                                                                      If line Is Nothing OrElse line = "." Then Exit Do
                                                                      mail.AppendLine(line)
                                                                  Loop
                                                                  Messages.Enqueue(mail.ToString())
                                                              Else
                                                                  mail.AppendLine(line)
                                                              End If
                                                              ' Every command, and the end of each DATA block,
                                                              ' gets the same "250 ok" reply.
                                                              w.WriteLine("250 ok")
                                                          Loop
                                                          w.WriteLine("221 bye")
                                                      End Using
                                                  Loop
                                              Catch
                                                  ' Stopped.
                                              End Try
                                          End Sub) With {.IsBackground = True}
            t.Start()
        End Sub

        ''' <summary>The messages with the given subject, decoded.</summary>
        Public Function WithSubject(subject As String) As String()
            ' A message matches only if its header holds exactly this encoded word: UTF-8 with
            ' Base64 of the whole subject.
            Return Messages.Where(Function(m) m.Contains("=?utf-8?B?" & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(subject)) & "?=")).Select(AddressOf Decode).ToArray()
        End Function

        Private Shared Function Decode(message As String) As String
            message = message.Replace(vbCr, "")
            ' The body starts after the first blank line. Its line breaks are removed and the rest
            ' is decoded as a single Base64 string. The result is the message with CRs removed,
            ' followed by the decoded text.
            Dim body As String = message.Substring(message.IndexOf(vbLf & vbLf) + 2).Replace(vbLf, "")
            Return message & Text.Encoding.UTF8.GetString(Convert.FromBase64String(body))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stopping the listener makes the blocked AcceptTcpClient throw. The outer Catch takes
            ' that as the end of the thread.
            _listener.Stop()
        End Sub
    End Class

    ''' <summary>Writes a 16-bit stereo 44.1 kHz WAV of a tone.</summary>
    Public Shared Sub WriteWav(file As String, seconds As Double)
        ' For example, 2 seconds gives 88200 frames of 4 bytes each (two 16-bit channels), which
        ' is 352800 data bytes.
        Dim frames As Integer = CInt(44100 * seconds)
        Using w As New BinaryWriter(IO.File.Create(file))
            ' The RIFF size counts the 36 header bytes that follow it plus the data, here 36 +
            ' 352800.
            w.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : w.Write(36 + frames * 4)
            ' The fmt chunk is 16 bytes long, with format 1 (PCM) and 2 channels.
            w.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt ")) : w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(2))
            ' Byte rate is 44100 * 4 = 176400, block align is 4 bytes per frame, and each sample
            ' is 16 bits.
            w.Write(44100) : w.Write(44100 * 4) : w.Write(CShort(4)) : w.Write(CShort(16))
            w.Write(Text.Encoding.ASCII.GetBytes("data")) : w.Write(frames * 4)
            For i As Integer = 0 To frames - 1
                ' The tone is a 440 Hz sine with peak 16000, inside the 16-bit range. The same
                ' sample is written for left and right.
                Dim v As Short = CShort(16000 * Math.Sin(2 * Math.PI * 440 * i / 44100))
                w.Write(v) : w.Write(v)
            Next
        End Using
    End Sub

End Class
