' Stand-in for Un4seen BASS.NET's Misc classes: a peak meter reading what its channel carries, and
' file conversion through the same command-line encoders as Enc.vb.
Namespace Un4seen.Bass.Misc

    Public Class DSP_PeakLevelMeter
        Implements IDisposable
        Private _channel As Integer

        Public Sub New()
        End Sub
        Public Sub New(channel As Integer, priority As Integer)
            _channel = channel
        End Sub
        Public Property CalcRMS As Boolean
        Public Property UpdateTime As Single
        ''' <summary>The peak on the 16-bit scale (0..32768) of what the channel carries.</summary>
        Public ReadOnly Property LevelL As Integer
            Get
                Return Engine.Level(_channel)
            End Get
        End Property
        ''' <summary>
        ''' Both sides return the same whole-channel level, and CalcRMS and UpdateTime are ignored,
        ''' unlike BASS.NET's meter, which measures each side and can give RMS.
        ''' </summary>
        Public ReadOnly Property LevelR As Integer
            Get
                Return Engine.Level(_channel)
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
            _channel = 0
        End Sub
    End Class

    Public MustInherit Class BaseEncoder
        Public Delegate Sub ENCODEFILEPROC(bytesTotal As Long, bytesDone As Long)
        Protected Sub New(channel As Integer)
        End Sub
        Public Property InputFile As String
        Public Property OutputFile As String
        Public Property Force16Bit As Boolean
        ''' <summary>The program and its arguments that turn InputFile into OutputFile.</summary>
        Friend MustOverride Function CommandLine() As String()

        Public Shared Function EncodeFile(encoder As BaseEncoder, proc As ENCODEFILEPROC, overwrite As Boolean, deleteInput As Boolean, updateTags As Boolean, fromPos As Double, toPos As Double) As Boolean
            If Not File.Exists(encoder.InputFile) OrElse (File.Exists(encoder.OutputFile) AndAlso Not overwrite) Then Return False
            Dim command As String() = encoder.CommandLine()
            Try
                Dim p As Process = Process.Start(New ProcessStartInfo(command(0), command(1)) With {.UseShellExecute = False, .RedirectStandardError = True})
                p.StandardError.ReadToEnd()
                p.WaitForExit()
                Dim total As Long = Math.Max(1, New FileInfo(encoder.InputFile).Length)
                ' The callback fires once with the full size after the encoder exits, and fromPos,
                ' toPos and updateTags are ignored, unlike BASS.NET, which reports progress as it
                ' goes.
                proc?.Invoke(total, total)
                If p.ExitCode = 0 AndAlso deleteInput Then File.Delete(encoder.InputFile)
                Return p.ExitCode = 0
            Catch
                Return False
            End Try
        End Function

        Public Shared Function EncodeFile(inputFile As String, outputFile As String, encoder As BaseEncoder, proc As ENCODEFILEPROC, overwrite As Boolean, deleteInput As Boolean, updateTags As Boolean, fromPos As Double, toPos As Double) As Boolean
            encoder.InputFile = inputFile
            encoder.OutputFile = outputFile
            Return EncodeFile(encoder, proc, overwrite, deleteInput, updateTags, fromPos, toPos)
        End Function

        Protected Function Quoted(path As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then path = path.Replace("\"c, "/"c)
            Return """" & path & """"
        End Function
    End Class

    Public Class EncoderLAME
        Inherits BaseEncoder
        Public Sub New(channel As Integer)
            MyBase.New(channel)
        End Sub
        Public Property LAME_TargetSampleRate As Integer
        Public Property LAME_PresetName As String
        Friend Overrides Function CommandLine() As String()
            Return {"lame", "--quiet -h " & If(String.IsNullOrEmpty(LAME_PresetName), "", "--preset " & LAME_PresetName & " ") &
                    If(LAME_TargetSampleRate > 0, "--resample " & (LAME_TargetSampleRate / 1000).ToString(Globalization.CultureInfo.InvariantCulture) & " ", "") &
                    Quoted(InputFile) & " " & Quoted(OutputFile)}
        End Function
    End Class

    Public Class EncoderFAAC
        Inherits BaseEncoder
        Public Sub New(channel As Integer)
            MyBase.New(channel)
        End Sub
        Public Property FAAC_WrapMP4 As Boolean
        Friend Overrides Function CommandLine() As String()
            ' This encoder runs ffmpeg's AAC encoder rather than the faac program that BASS.NET's
            ' EncoderFAAC drives.
            Return {"ffmpeg", "-y -loglevel error -i " & Quoted(InputFile) & " -c:a aac" & If(FAAC_WrapMP4, " -f mp4 ", " -f adts ") & Quoted(OutputFile)}
        End Function
    End Class

    Public Class EncoderWAV
        Inherits BaseEncoder
        Public Sub New(channel As Integer)
            MyBase.New(channel)
        End Sub
        Public Property WAV_BitsPerSample As Integer = 16
        Friend Overrides Function CommandLine() As String()
            Return {"ffmpeg", "-y -loglevel error -i " & Quoted(InputFile) & " -c:a pcm_s" & WAV_BitsPerSample & "le " & Quoted(OutputFile)}
        End Function
    End Class

End Namespace
