Imports System.Globalization
Imports System.IO

''' <summary>
''' Decodes one Atmos file for frmAtmosDecode (when it does not use the process queue): the same
''' extract and Dolby Reference Player pipeline as DolbyDecodeFileProcess, which writes the decoded
''' WAV to the decoder temp folder as &lt;name&gt;.wav, where clsWavConverter picks it up.
''' </summary>
Public Class clsAtmosFileDecoder

    Public Event DecodeProgress(pValue As Integer)
    Public Event DecodeError(pError As String)

    Private WithEvents _DecodeProcess As DolbyDecodeFileProcess
    Private WithEvents _ProgressControl As utrlProcessProgress

    ''' <summary>
    ''' Decodes pFileName (stream pAtmosStreamNo of type pAtmosStreamType) to the temp folder. False
    ''' when the file type is not supported; decoder failures arrive through DecodeError.
    ''' </summary>
    Public Async Function DecodeFileAsync(pFileName As String, pIndex As Integer, pAtmosStreamType As String, pAtmosStreamNo As Integer, pDialNorm As String,
                                          pChannelConfigID As Integer, pTruehdDecPresentation As Integer) As Task(Of Boolean)
        ' The job reports progress through a progress control, which needs a window handle for its
        ' BeginInvoke; this one is never shown.
        _ProgressControl = New utrlProcessProgress With {.ProcessName = pFileName}
        Dim lHandle As IntPtr = _ProgressControl.Handle
        _DecodeProcess = New DolbyDecodeFileProcess With {.ProcessProgressControl = _ProgressControl}
        _DecodeProcess.SetDecoderSettings(New FileDecodeSettings With {
                                          .FileName = pFileName,
                                          .FolderName = Path.GetDirectoryName(pFileName),
                                          .AtmosStreamType = pAtmosStreamType,
                                          .AtmosStreamNo = pAtmosStreamNo,
                                          .DialNorm = pDialNorm,
                                          .ChannelConfigID = pChannelConfigID,
                                          .TruehdDecPresentation = pTruehdDecPresentation})
        _DecodeProcess.SetBatchDecoderSettingsings(New BatcheDecodeSettings With {
                                                   .ChannelConfigID = pChannelConfigID,
                                                   .TruehdDecPresentation = pTruehdDecPresentation,
                                                   .DialNorm = pDialNorm})
        Try
            Return Await _DecodeProcess.StartProcess()
        Finally
            _DecodeProcess = Nothing
            _ProgressControl.Dispose()
            _ProgressControl = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Overall peak level (dB, 2 decimals) of the WAV decoded from pFileName; -100 when there is
    ''' none or it cannot be measured.
    ''' </summary>
    Public Async Function GetMaxPeakVolumeAsync(pFileName As String) As Task(Of Decimal)
        Dim lDecodedWav As String = Path.Combine(GetDecoderTempFolder(), RemoveIllegalFileNameCharacters(Path.GetFileNameWithoutExtension(pFileName)) & ".wav")
        If Not File.Exists(lDecodedWav) Then Return -100
        Try
            Dim lOutput As String = Await Task.Run(Function()
                                                       Using lProcess As New Process()
                                                           lProcess.StartInfo = New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe"),
                                                                $"-hide_banner -ignore_length true -i ""{lDecodedWav}"" -af astats=measure_overall=Peak_level:measure_perchannel=none -f null -") With {
                                                                .CreateNoWindow = True, .UseShellExecute = False, .RedirectStandardError = True}
                                                           lProcess.Start()
                                                           Dim lText As String = lProcess.StandardError.ReadToEnd()
                                                           lProcess.WaitForExit()
                                                           Return lText
                                                       End Using
                                                   End Function)
            Dim lPeakLine As String = lOutput.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).LastOrDefault(Function(l) l.Contains("Peak level dB: "))
            If lPeakLine IsNot Nothing Then
                Return Decimal.Round(Decimal.Parse(lPeakLine.Split(":"c).Last.Trim, NumberStyles.Float, CultureInfo.InvariantCulture), 2, MidpointRounding.ToEven)
            End If
        Catch ex As Exception
            RaiseEvent DecodeError("Error measuring the peak level of " & lDecodedWav & ": " & ex.Message)
        End Try
        Return -100
    End Function

    Private Sub _ProgressControl_ProgressChanged(pValue As Integer) Handles _ProgressControl.ProgressChanged
        RaiseEvent DecodeProgress(pValue)
    End Sub

    Private Sub _DecodeProcess_ProcessError(pError As String) Handles _DecodeProcess.ProcessError
        RaiseEvent DecodeError(pError)
    End Sub

End Class
