' Converts an existing audio file on a background worker, choosing the encoder by the output
' extension: MP3, AAC wrapped in an MP4 container, raw AAC, or 16-bit WAV for anything else.
' EncodeFile builds the output path next to the source and starts the worker. ConvertFile runs on
' the worker thread, sends encoder progress to SetProgress and stores the encoder's result in
' mblnStatus. The worker's progress and completion handlers then raise FileEncodingProgress and
' FileEncodingCompleted with a percentage and that stored result.
Imports System.ComponentModel
Imports Un4seen.Bass.Misc.BaseEncoder
Imports Un4seen.Bass.Misc

Public Class ConvertAudio

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach the DoWork, ProgressChanged and
    ''' RunWorkerCompleted handlers.
    ''' </summary>
    WithEvents bkgConvert As New BackgroundWorker

    ''' <summary>
    ''' These three fields are shared across threads: EncodeFile writes the paths before the worker
    ''' starts, ConvertFile reads them and writes the status on the worker, and the completion
    ''' handler reads the status afterwards.
    ''' </summary>
    Private mstrFilenameSrc As String = ""
    Private mstrFilenameDest As String = ""
    Private mblnStatus As Boolean = False

    ''' <summary>
    ''' Every encoder call passes this method as its progress callback. For example, Position 250 of
    ''' Length 1000 gives 25.0. ReportProgress takes an integer, so fractions are rounded to a whole
    ''' percentage.
    ''' </summary>
    Private Sub SetProgress(Length As Long, Position As Long)
        ' This code will set the progress percentage the best way possible.
        ' Don't fiddle with the progress as the api will only send progress
        ' information for significant events.

        Dim nPercent As Single = CType(Position / Length * 100, Single) ' nPercent is between 0.00 and 100.00%
        bkgConvert.ReportProgress(nPercent)
    End Sub

    Private Sub OnFileEncodingCompleted(Status As Boolean)
        RaiseEvent FileEncodingCompleted(Status)
    End Sub

    Public Sub New()

        ' Without this, ReportProgress in SetProgress would throw.
        bkgConvert.WorkerReportsProgress = True
        bkgConvert.WorkerSupportsCancellation = True

    End Sub

    Public Event FileEncodingProgress(nPercent As Single)
    Public Event FileEncodingCompleted(Status As Boolean)

    ''' <summary>
    ''' Extension must include its leading dot. For example, "C:\a\song.wav" with ".mp3" gives
    ''' "C:\a\song.mp3". If the source file does not exist, nothing starts and no event is raised.
    ''' </summary>
    Public Sub EncodeFile(Filename As String, Extension As String)
        If System.IO.File.Exists(Filename) Then
            mstrFilenameSrc = Filename
            mstrFilenameDest = IO.Path.GetDirectoryName(Filename) & "\" _
                    & IO.Path.GetFileNameWithoutExtension(Filename) _
                    & Extension

            ' Only one conversion can run at a time, because RunWorkerAsync throws while the
            ' worker is still busy.
            bkgConvert.RunWorkerAsync()
        End If
    End Sub

    Private Sub ConvertFile()

        ' ToUpper makes the match case-insensitive. Any extension not listed, including none,
        ' falls through to the WAV encoder.
        Select Case IO.Path.GetExtension(mstrFilenameDest).ToUpper
            Case ".MP3"
                ' The MP3 encoder is given its input and output on its own properties, so it uses
                ' the EncodeFile overload without file-name arguments.
                Dim lame As New EncoderLAME(0) With {
                    .LAME_PresetName = "standard", ' choose a preset
                    .InputFile = mstrFilenameSrc,
                    .OutputFile = mstrFilenameDest
                }
                mblnStatus = BaseEncoder.EncodeFile(lame, AddressOf SetProgress, True, False, True, -1, -1)
            Case ".M4A"
                Dim faac As New EncoderFAAC(0) With {
                    .Force16Bit = True, ' force 16-bit data
                    .FAAC_WrapMP4 = True ' wrap the FAAC output in an MP4 container, change to Extension of .m4a
                }
                mblnStatus = BaseEncoder.EncodeFile(mstrFilenameSrc, mstrFilenameDest, faac, AddressOf SetProgress, True, False, True, -1, -1)
            Case ".AAC"
                Dim rawAac As New EncoderFAAC(0) With {
                    .Force16Bit = True, ' force 16-bit data
                    .FAAC_WrapMP4 = False ' no MP4 wrapping = raw AAC output, change to Extension of .aac
                }
                mblnStatus = BaseEncoder.EncodeFile(mstrFilenameSrc, mstrFilenameDest, rawAac, AddressOf SetProgress, True, False, True, -1, -1)
            Case Else
                Dim enc As New EncoderWAV(0) With {
                    .WAV_BitsPerSample = 16
                }
                mblnStatus = BaseEncoder.EncodeFile(mstrFilenameSrc, mstrFilenameDest, enc, AddressOf SetProgress, True, False, True, -1, -1)
        End Select

    End Sub

    Private Sub bkgConvert_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bkgConvert.DoWork
        ConvertFile()
    End Sub

    Private Sub bkgConvert_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bkgConvert.RunWorkerCompleted
        OnFileEncodingCompleted(mblnStatus)

    End Sub

    Private Sub bkgConvert_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bkgConvert.ProgressChanged
        ' The worker carries only whole-number percentages, so this event never reports fractions.
        RaiseEvent FileEncodingProgress(CSng(e.ProgressPercentage))
    End Sub

End Class
