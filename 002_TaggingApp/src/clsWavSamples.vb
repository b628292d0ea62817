' Loads an audio file and reduces it to per-channel lists of chart points for plotting amplitude
' over time. GetSamplesFromFile decides whether the file is read in place (WAV, or FLAC while
' gReadFlacFile is False) or is first converted to a temporary WAV by an external program started
' through RunExeAndConverToWav and RunExe. The reader that runs sets the channel count, sample
' width and rate fields. It then decodes every 20th or 30th interleaved frame into one
' ChannelSampleList per channel and records LastTs. Call GetSamplesFromFile before reading
' ChannelsSampleLists or LastTs, which hold Nothing and a zero TimeSpan until then.
Imports System.IO
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors
Imports NAudio.Flac
Imports NAudio.Wave
Public Class clsWavSamples
    ''' <summary>
    ''' Starting value only; both readers overwrite it with the channel count from the file's
    ''' header.
    ''' </summary>
    Private _NoOfChannels As Integer = 6
    ''' <summary>
    ''' Bytes per single-channel sample, derived as bits per sample divided by 8 (16 gives 2, 24
    ''' gives 3, 32 gives 4); it selects the decoding branch in the readers.
    ''' </summary>
    Private bytesPerSample As Integer
    Private _SampleRate As Integer
    Private _Count As Integer
    Private _FileName As String
    Private _WaveFormat As WaveFormat
    Private _ChannelsSampleLists As List(Of ChannelSampleList)
    ''' <summary>
    ''' Assigning Nothing to a TimeSpan gives TimeSpan.Zero. After a read it holds the time one
    ''' decimation step past the last point added.
    ''' </summary>
    Private _LastTs As TimeSpan = Nothing

    Public ReadOnly Property WaveFormat As WaveFormat
        Get
            Return _WaveFormat
        End Get
    End Property

    Public ReadOnly Property ChannelsSampleLists As List(Of ChannelSampleList)
        Get
            Return _ChannelsSampleLists
        End Get
    End Property

    Public ReadOnly Property LastTs As TimeSpan
        Get
            Return _LastTs
        End Get
    End Property

    ''' <summary>
    ''' Only stores the path; no file is opened until GetSamplesFromFile runs.
    ''' </summary>
    Public Sub New(ByVal pFileName As String)
        _FileName = pFileName
    End Sub

    ''' <summary>
    ''' Returns False only when conversion to WAV fails. After a read it returns True even if
    ''' deleting the temporary file fails, which is reported in a message box instead. Exceptions
    ''' raised by the readers are not caught here.
    ''' </summary>
    Public Function GetSamplesFromFile() As Boolean
        Dim vWavFile As String = _FileName
        Dim bIsTempFile As Boolean = False
        Dim vFileInfo As FileInfo = New FileInfo(_FileName)
        ' WAV, and FLAC while gReadFlacFile is False, are read in place; every other extension,
        ' including FLAC while gReadFlacFile is True, goes through an external converter.
        If vFileInfo.Extension.ToLower = ".wav" Or (vFileInfo.Extension.ToLower = ".flac" And Not gReadFlacFile) Then
            vWavFile = _FileName
        Else
            Try
                ' The temporary name keeps the source name with its extension replaced, e.g.
                ' take.mp3 becomes take-temp.wav.
                vWavFile = vFileInfo.Name.Replace(vFileInfo.Extension, "-temp.wav")
                Dim vTempFolder As String = Path.Combine(FileIO.SpecialDirectories.Temp, "MMH")
                ' A configured folder is used only when the default-temp setting is off, a name is
                ' set and that folder already exists; otherwise the system temp folder is used, in
                ' both cases with an MMH subfolder.
                If Not gUseWindowsDefaultTempFolder And gTempFolderName <> "" Then
                    If Directory.Exists(gTempFolderName) Then
                        vTempFolder = Path.Combine(gTempFolderName, "MMH")
                    End If
                End If
                If Not Directory.Exists(vTempFolder) Then
                    Directory.CreateDirectory(vTempFolder)
                End If
                vWavFile = Path.Combine(vTempFolder, vWavFile)
                ' A leftover file from an earlier run is removed so that the existence check after
                ' conversion shows that this conversion produced output.
                If File.Exists(vWavFile) Then
                    File.Delete(vWavFile)
                End If
                bIsTempFile = True
                ' RunExe reports its own errors and does not throw, so success is judged only by
                ' whether the output file appeared.
                RunExeAndConverToWav(_FileName, vWavFile, 0)
                If Not File.Exists(vWavFile) Then
                    XtraMessageBox.Show("Error: Failed to convert to wav", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Catch ex As Exception
                XtraMessageBox.Show("Error: Failed to convert to wav " & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End If

        ' Same FLAC condition as above, so FLAC read in place goes to FlacReader and every other
        ' case, converted files included, is read as WAV.
        If vFileInfo.Extension.ToLower = ".flac" And Not gReadFlacFile Then
            ReadFlacSamples(vWavFile)
        Else
            ReadWavSamples(vWavFile)
        End If
        Try
            ' Only converter output is deleted; the source file is left untouched.
            If bIsTempFile Then
                If File.Exists(vWavFile) Then
                    File.Delete(vWavFile)
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error deleting temp file: " & vWavFile & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Decodes a FLAC file with the same decimation as ReadWavSamples, except that 4-byte samples
    ''' are always treated as 32-bit integers.
    ''' </summary>
    Private Sub ReadFlacSamples(ByVal pFileName As String)
        Using FlacFile = New FlacReader(pFileName)
            _NoOfChannels = FlacFile.WaveFormat.Channels
            bytesPerSample = FlacFile.WaveFormat.BitsPerSample / 8
            _SampleRate = FlacFile.WaveFormat.SampleRate

            Dim maxSampleValue As Double
            ' Scale factors map integer samples to roughly -1..1. 24-bit samples use the 32-bit
            ' factor because the decoding below shifts them into the top three bytes of an Int32.
            Select Case FlacFile.WaveFormat.BitsPerSample
                Case 16
                    maxSampleValue = 1.0 / (32767.0)
                Case 24, 32
                    maxSampleValue = 1.0 / (2147483647.0)
            End Select

            ' A frame is one sample for every channel; e.g. 2 channels of 16 bits gives 4 bytes,
            ' so a 4,000,000-byte stream holds about 1,000,000 frames, and the read is trimmed to
            ' whole frames.
            Dim vSampleFrameSize As Integer = bytesPerSample * _NoOfChannels
            Dim vNoOfSamples As Integer = (FlacFile.Length - 1) / vSampleFrameSize
            Dim vBytesToRead As Integer = vNoOfSamples * vSampleFrameSize
            Dim vReadBuffer As Byte() = New Byte(vBytesToRead - 1) {}
            ' Holds the number of bytes actually read, which can be fewer than requested; the
            ' loops stop at this offset.
            Dim samplesRead As Integer = FlacFile.Read(vReadBuffer, 0, vBytesToRead)

            _ChannelsSampleLists = New List(Of ChannelSampleList)
            ' Decimation step: one point is kept per 20 frames, or per 30 above 48 kHz. At 44.1
            ' kHz a 60-second file yields 2,646,000 / 20 = 132,300 points per channel.
            Dim vMaxpoints As Integer = 20

            If _SampleRate > 48000 Then
                vMaxpoints = 30
            End If

            ' Duration of one frame in seconds; each point's time is its frame index times this
            ' value.
            Dim vOneSampleSec As Double = 1 / _SampleRate
            ' Scratch buffer for the three bytes of a 24-bit sample.
            Dim ba(2) As Byte
            For c As Integer = 0 To _NoOfChannels - 1
                Dim csl As ChannelSampleList = New ChannelSampleList()
                ' Samples are interleaved, so channel c starts c samples into each frame; e.g.
                ' with 16-bit stereo, channel 1 starts at byte 2.
                Dim i = (c * bytesPerSample)
                Dim vPointCount = 0

                Select Case bytesPerSample
                    Case 2
                        While vPointCount < vNoOfSamples
                            If i >= samplesRead Then
                                Exit While
                            End If
                            csl.Add(New SeriesPoint(TimeSpan.FromSeconds(vPointCount * vOneSampleSec), BitConverter.ToInt16(vReadBuffer, i) * maxSampleValue))
                            ' The offset advances by whole frames so it stays on channel c; for
                            ' 16-bit stereo with step 20 that is 80 bytes and 20 frames.
                            i += vSampleFrameSize * vMaxpoints
                            vPointCount += vMaxpoints
                        End While
                    Case 3
                        While vPointCount < vNoOfSamples
                            If i >= samplesRead Then
                                Exit While
                            End If
                            Array.Copy(vReadBuffer, i, ba, 0, bytesPerSample)
                            ' Placing a zero low byte before the three little-endian sample bytes
                            ' puts the 24-bit value in the top of an Int32 and keeps its sign; it
                            ' is then scaled by the 32-bit factor.
                            csl.Add(New SeriesPoint(TimeSpan.FromSeconds(vPointCount * vOneSampleSec), BitConverter.ToInt32(New Byte() {0, ba(0), ba(1), ba(2)}, 0) * maxSampleValue))
                            i += vSampleFrameSize * vMaxpoints
                            vPointCount += vMaxpoints
                        End While
                    Case 4
                        While vPointCount < vNoOfSamples AndAlso i < samplesRead
                            csl.Add(New SeriesPoint(TimeSpan.FromSeconds(vPointCount * vOneSampleSec), BitConverter.ToInt32(vReadBuffer, i) * maxSampleValue))
                            i += vSampleFrameSize * vMaxpoints
                            vPointCount += vMaxpoints
                        End While
                End Select
                ' Overwritten for each channel, so the value kept comes from the last channel; it
                ' is the time of the step after the final point added.
                _LastTs = TimeSpan.FromSeconds(vPointCount * vOneSampleSec)
                _ChannelsSampleLists.Add(csl)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Same frame arithmetic and decimation as ReadFlacSamples, but reads through WaveFileReader
    ''' and can also decode 32-bit float samples.
    ''' </summary>
    Private Sub ReadWavSamples(ByVal pFileName As String)
        Using WaveFile = New WaveFileReader(pFileName)
            _NoOfChannels = WaveFile.WaveFormat.Channels
            bytesPerSample = WaveFile.WaveFormat.BitsPerSample / 8
            _SampleRate = WaveFile.WaveFormat.SampleRate

            Dim maxSampleValue As Double
            Select Case WaveFile.WaveFormat.BitsPerSample
                Case 16
                    maxSampleValue = 1.0 / (32767.0)
                Case 24, 32
                    maxSampleValue = 1.0 / (2147483647.0)
            End Select

            Dim vSampleFrameSize As Integer = bytesPerSample * _NoOfChannels
            Dim vNoOfSamples As Integer = (WaveFile.Length - 1) / vSampleFrameSize
            Dim vBytesToRead As Integer = vNoOfSamples * vSampleFrameSize
            Dim vReadBuffer As Byte() = New Byte(vBytesToRead - 1) {}
            Dim samplesRead As Integer = WaveFile.Read(vReadBuffer, 0, vBytesToRead)
            ' Float samples are flagged in the plain header and, for more than two channels, in the
            ' extensible header's sub-format.
            Dim vIsFloat As Boolean = WaveFile.WaveFormat.Encoding = WaveFormatEncoding.IeeeFloat OrElse
                (TypeOf WaveFile.WaveFormat Is WaveFormatExtensible AndAlso CType(WaveFile.WaveFormat, WaveFormatExtensible).SubFormat = NAudio.Dmo.AudioMediaSubtypes.MEDIASUBTYPE_IEEE_FLOAT)

            _ChannelsSampleLists = New List(Of ChannelSampleList)
            Dim vMaxpoints As Integer = 20

            If _SampleRate > 48000 Then
                vMaxpoints = 30
            End If

            Dim vOneSampleSec As Double = 1 / _SampleRate
            Dim ba(2) As Byte
            For c As Integer = 0 To _NoOfChannels - 1
                Dim csl As ChannelSampleList = New ChannelSampleList()
                Dim i = (c * bytesPerSample)
                Dim vPointCount = 0

                Select Case bytesPerSample
                    Case 2
                        While vPointCount < vNoOfSamples
                            If i >= samplesRead Then
                                Exit While
                            End If
                            csl.Add(New SeriesPoint(TimeSpan.FromSeconds(vPointCount * vOneSampleSec), BitConverter.ToInt16(vReadBuffer, i) * maxSampleValue))
                            i += vSampleFrameSize * vMaxpoints
                            vPointCount += vMaxpoints
                        End While
                    Case 3
                        While vPointCount < vNoOfSamples
                            If i >= samplesRead Then
                                Exit While
                            End If
                            Array.Copy(vReadBuffer, i, ba, 0, bytesPerSample)
                            csl.Add(New SeriesPoint(TimeSpan.FromSeconds(vPointCount * vOneSampleSec), BitConverter.ToInt32(New Byte() {0, ba(0), ba(1), ba(2)}, 0) * maxSampleValue))
                            i += vSampleFrameSize * vMaxpoints
                            vPointCount += vMaxpoints
                        End While
                    ' Handles 4-byte samples and any other width: float data is used as stored,
                    ' and integer data is scaled by the 32-bit factor.
                    Case Else
                        While vPointCount < vNoOfSamples AndAlso i < samplesRead
                            csl.Add(New SeriesPoint(TimeSpan.FromSeconds(vPointCount * vOneSampleSec), If(vIsFloat, CDbl(BitConverter.ToSingle(vReadBuffer, i)), BitConverter.ToInt32(vReadBuffer, i) * maxSampleValue)))
                            i += vSampleFrameSize * vMaxpoints
                            vPointCount += vMaxpoints
                        End While
                End Select
                _LastTs = TimeSpan.FromSeconds(vPointCount * vOneSampleSec)
                _ChannelsSampleLists.Add(csl)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Chooses the converter by the source extension: flac.exe decodes FLAC with -f so that it may
    ''' overwrite the output, and ffmpeg converts anything else to 16-bit little-endian PCM WAV.
    ''' </summary>
    Private Sub RunExeAndConverToWav(ByVal pFileName As String, pOutputFileName As String, ByVal pBitDepth As Integer)
        If pFileName.ToLower.EndsWith(".flac") Then
            RunExe("flac.exe", "-d """ & pFileName & """ -o """ & pOutputFileName & """ -f")
        Else
            RunExe("ffmpeg.exe", "-i """ & pFileName & """ -acodec pcm_s16le """ & pOutputFileName & """")
        End If
    End Sub

    ''' <summary>
    ''' Runs a program from the application's base directory with no window and blocks until it
    ''' exits; a failure is shown in a message box and not rethrown.
    ''' </summary>
    Private Sub RunExe(pFileName As String, pArguments As String)
        Try
            Using vProcess = New Process()
                vProcess.StartInfo.CreateNoWindow = True
                vProcess.StartInfo.UseShellExecute = False
                vProcess.StartInfo.RedirectStandardOutput = True
                vProcess.EnableRaisingEvents = True
                vProcess.StartInfo.RedirectStandardError = True
                vProcess.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, pFileName)
                vProcess.StartInfo.Arguments = pArguments
                vProcess.Start()
                ' Standard error is read asynchronously so the child can keep writing diagnostics
                ' while WaitForExit blocks.
                vProcess.BeginErrorReadLine()
                vProcess.WaitForExit()
                vProcess.Close()
                vProcess.Dispose()
            End Using
        Catch ex As Exception
            Dim vMessage = "Error running external program: " & ex.Message
            XtraMessageBox.Show(vMessage, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class


''' <summary>
''' Holds the chart points for one channel. The Friend constructor limits creation to this assembly,
''' where the readers fill it through Add.
''' </summary>
Public Class ChannelSampleList
    Private _ChannelPoints As New SeriesPointCollection

    Friend Sub New()
    End Sub

    Public ReadOnly Property ChannelPoints As SeriesPointCollection
        Get
            Return _ChannelPoints
        End Get
    End Property

    Public Sub Add(pPoint As SeriesPoint)
        _ChannelPoints.Add(pPoint)
    End Sub

End Class
