' Applies per-channel gain to an audio file through FFmpeg, can run a peak limiter on the gained
' result, and gathers level and DR figures for display. ApplyGainToFile builds a gain-target
' string and runs IntelligentGain into _GainedFileName. It may then call
' GetAudioFileStatsForLimiterCompressor and ApplyLimiterCompressor, which both work on
' _GainedFileName, and finally GetAudioFileStats. The peak figures must be gathered before the
' limiter because _LowestPeak and _AveragePeak feed its threshold. FFmpeg runs are wrapped in
' LongRunning tasks and awaited so the UI thread stays free, and UI changes go through
' BeginInvokeSafe and the ShowMarqueProgressBar event.
Imports System.IO
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraEditors
Imports VelsaVo
Imports MMHDatabase

Partial Public Class uctrlChannelVolumes
    Inherits XtraUserControl

    ''' <summary>
    ''' Path written by the gain step; the limiter peak scan and the limiter read it, so they are
    ''' only meaningful after ApplyGainToFile has set it.
    ''' </summary>
    Private _GainedFileName As String

    ''' <summary>
    ''' Returns False without running FFmpeg when validation fails or editing is not allowed. It
    ''' returns True once the gain succeeds, whether or not the limiter did, since the limiter's
    ''' result is ignored.
    ''' </summary>
    Async Function ApplyGainToFile(pBackUpOriginalToFolder As String) As Task(Of Boolean)

        If Not ValidateGain() Then Return False
        If Not _EditGainAllowed Then Return False

        _BackUpParentFolder = pBackUpOriginalToFolder

        CheckGainTargets()

        Dim lFFmpegGainTargets As String = ""
        Dim i As Integer = 1
        For Each cc As uctrlChannelVolume In _ChannelControls
            ' One-based channel index, "p", then the gain with two decimals and a trailing space.
            ' For example, gains 1.5 and -2 give "1p1.50 2p-2.00 ".
            lFFmpegGainTargets &= i & "p" & cc.Gain.ToString("0.00") & " "
            i += 1
        Next

        ' ToString uses the current culture, so a comma-decimal locale would write "1,50"; this
        ' turns it back into "1.50".
        lFFmpegGainTargets = lFFmpegGainTargets.Replace(",", ".")

        RaiseEvent ShowMarqueProgressBar(True, $"Processing Gain")
        Invalidate()

        Dim lErrorList As New List(Of String)

        ' Set inside the background lambda and read only after the Await, so the result is
        ' complete when checked; False means the gain step failed.
        Dim lErrorCheck As Boolean = False

        ' The gained file goes where the output choice says: over the source when none is set,
        ' else into the Remixed subfolder or the user's folder (MakeOutputPaths); the limiter works on that file.
        _GainedFileName = If(_BackUpParentFolder = "", _FileName, MakeOutputPaths(_FileName, _BackUpParentFolder))

        Dim lTask As New System.Threading.Tasks.Task(Sub()
                                                         ' Reads _FileName and writes _GainedFileName; when
                                                         ' both are the same path the source is overwritten.
                                                         lErrorCheck = mGainControlFFMPEG.IntelligentGain(lFFmpegGainTargets, _FileName, modFFMPEGPath.FFMPEGPath, lErrorList, _GainedFileName)
                                                     End Sub, Threading.Tasks.TaskCreationOptions.LongRunning Or Threading.Tasks.TaskCreationOptions.PreferFairness)

        ' The task is built cold with the constructor, so it must be started before it is awaited
        ' or the Await would never finish.
        lTask.Start()
        Await lTask

        ' On gain failure the progress bar is cleared and both the limiter and the stats steps are
        ' skipped.
        If Not lErrorCheck Then
            RaiseEvent ShowMarqueProgressBar(False, "")
            Return False
        End If

        If gApplyVolumeLimiter Then
            Await Me.GetAudioFileStatsForLimiterCompressor()
            ' Picks the limiter threshold: 1 uses the lowest peak, 2 the average peak, 3 the user
            ' value. Any other value skips the limiter even though peaks were already measured;
            ' pTarget is always 0 here.
            Select Case gLimiterMode
                Case 1
                    RaiseEvent ShowMarqueProgressBar(True, $"Processing Peak Limiter using minimum: {_LowestPeak.ToString}db")
                    Await Me.ApplyLimiterCompressor(_LowestPeak, 0)
                Case 2
                    RaiseEvent ShowMarqueProgressBar(True, $"Processing Peak Limiter using average: {_AveragePeak.ToString}db")
                    Await Me.ApplyLimiterCompressor(_AveragePeak, 0)
                Case 3
                    RaiseEvent ShowMarqueProgressBar(True, $"Processing Peak Limiter to user defined: {gLimiterUserTarget.ToString}db")
                    Await Me.ApplyLimiterCompressor(gLimiterUserTarget, 0)
            End Select
        End If

        ' GetAudioFileStats measures _FileName, not _GainedFileName.
        If gVolumeBackupLocation = "" Then
            Await Me.GetAudioFileStats()
        End If

        RaiseEvent ShowMarqueProgressBar(False, "")

        Return True

    End Function

    ''' <summary>
    ''' Measures _FileName in the background, parses the output, runs a rear-balance check when
    ''' _CheckDifference is positive, and then computes and shows DR. Errors in that block are
    ''' swallowed; the buttons are re-enabled and True is returned in every case.
    ''' </summary>
    Async Function GetAudioFileStats() As Task(Of Boolean)

        Try

            RaiseEvent ShowMarqueProgressBar(True, $"Finding Stats")
            Invalidate()

            Dim lTask As New System.Threading.Tasks.Task(Sub()
                                                             RunFFmpegAndGetOutput(_FileName)
                                                         End Sub, Threading.Tasks.TaskCreationOptions.LongRunning Or Threading.Tasks.TaskCreationOptions.PreferFairness)

            lTask.Start()
            Await lTask

            UpdateFFmpegOutput()

            If _CheckDifference > 0 Then
                CheckRearBalance(_CheckDifference)
            End If

            RaiseEvent ShowMarqueProgressBar(True, $"Finding DR")

            Dim lDRMeter As New clsDRMeter
            Await lDRMeter.GetDRFromFile(_FileName, True)

            _Dr = Me.CalculateCorrectedDR(lDRMeter.ChannelDRList, False)

            Dim lDRArray As List(Of Single) = lDRMeter.ChannelDRList
            ' Per-channel DR is assigned by index; if the DR list is longer than _ChannelControls,
            ' the out-of-range error is caught and the remaining values are dropped.
            Try
                For i As Integer = 0 To lDRArray.Count - 1
                    _ChannelControls(i).DR = lDRArray(i)
                Next
            Catch ex As Exception

            End Try


            Dim lColor As System.Drawing.Color

            ' Cases are tested in order and the first match wins. For example, _Dr 9.0 fails <
            ' 6.5, < 7.5 and < 8.5, then matches < 9.5.
            Select Case _Dr
                Case < 6.5
                    lColor = System.Drawing.ColorTranslator.FromHtml("#FF0000")
                Case < 7.5
                    lColor = System.Drawing.ColorTranslator.FromHtml("#FF3200")
                Case < 8.5
                    lColor = System.Drawing.ColorTranslator.FromHtml("#FF5000")
                Case < 9.5
                    lColor = System.Drawing.ColorTranslator.FromHtml("#FF9600")
                Case < 10.5
                    lColor = System.Drawing.ColorTranslator.FromHtml("#FFD100")
                Case < 11.5
                    lColor = System.Drawing.ColorTranslator.FromHtml("#C8FF00")
                Case < 12.5
                    lColor = System.Drawing.ColorTranslator.FromHtml("#96FF00")
                Case < 13.5
                    lColor = System.Drawing.ColorTranslator.FromHtml("#46FF00")
                Case Else
                    lColor = System.Drawing.ColorTranslator.FromHtml("#14FF14")
            End Select

            uctrlChannelPlayer1.lblDR.BeginInvokeSafe(Sub() uctrlChannelPlayer1.lblDR.Text = _Dr)
            uctrlChannelPlayer1.lblDR.BeginInvokeSafe(Sub() uctrlChannelPlayer1.lblDR.BackColor = lColor)

        Catch ex As Exception
        End Try

        ' These run outside the Try, so the buttons come back even when measuring failed.
        uctrlChannelPlayer1.btnApplyGain.BeginInvokeSafe(Sub() uctrlChannelPlayer1.btnApplyGain.Enabled = True)
        uctrlChannelPlayer1.btnPlay.BeginInvokeSafe(Sub() uctrlChannelPlayer1.btnPlay.Enabled = True)
        uctrlChannelPlayer1.btnViewWaveForm.BeginInvokeSafe(Sub() uctrlChannelPlayer1.btnViewWaveForm.Enabled = True)

        'if choose color wave form not ready
        Await Task.Delay(5)

        RaiseEvent ShowMarqueProgressBar(False, "")

        Invalidate()

        Return True

    End Function

    ''' <summary>
    ''' Does nothing when WaveformComponentType is 0. Otherwise it polls once a second for
    ''' OddEvenControlsReady, showing ucCWF centred while waiting, then loads the file and may
    ''' recompute DR from the waveform meter.
    ''' </summary>
    Private Async Sub uctrlChannelPlayer1_WaveForm_Click() Handles uctrlChannelPlayer1.WaveForm_Click
        Try

            If uctrlChannelPlayer1.WaveformComponentType = 0 Then
                Return
            End If

            Dim lElapsedTime As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew

            Do Until uctrlChannelPlayer1.OddEvenControlsReady

                'only do once
                If Not uctrlChannelPlayer1.ucCWF.ProgressShown Then
                    uctrlChannelPlayer1.ucCWF.Location = New Point(Me.Width \ 2 - uctrlChannelPlayer1.ucCWF.Width \ 2, Me.Height \ 2 - uctrlChannelPlayer1.ucCWF.Height \ 2)
                    uctrlChannelPlayer1.ucCWF.Show()
                    uctrlChannelPlayer1.ucCWF.BringToFront()
                    uctrlChannelPlayer1.ucCWF.Refresh()
                End If

                'wait
                Await Task.Delay(1000)

                ' Gives up after 30 seconds without assigning FileName or touching the DR label.
                If lElapsedTime.ElapsedMilliseconds >= 30000 Then 'timeout after 30 seconds
                    uctrlChannelPlayer1.ucCWF.Hide()
                    Exit Sub
                End If

            Loop

            uctrlChannelPlayer1.ucCWF.Hide()

            uctrlChannelPlayer1.FileName = _FileName

            Dim lNoOfChans As Integer = _ChannelControls.Count


            ' Waits for every ucCWF task to finish, polling every 200 ms with no timeout, before
            ' reading its DR list, which would otherwise be incomplete.
            If gCorrcetedDR AndAlso lNoOfChans > Me._ValidZoneLFE + 1 Then 'for more than a 5.0 file the average source DR 
                'rebuild the _Dr as some channel may have been muted after changing gains.
                'so add the new non muted channels again.

                Do Until uctrlChannelPlayer1.ucCWF.Tasks.Count = 0
                    Await Task.Delay(200)
                Loop

                _Dr = Me.CalculateCorrectedDR(uctrlChannelPlayer1.ucCWF.DRMeter.ChannelDRList, False)

            End If

            Me.uctrlChannelPlayer1.lblDR.Text = _Dr

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Peaks are reset first so a failed run leaves zeros rather than stale values. It returns
    ''' False only when the FFmpeg task throws; parse errors are swallowed and still return True.
    ''' </summary>
    Public Async Function GetAudioFileStatsForLimiterCompressor() As Task(Of Boolean)

        _LowestPeak = 0
        _AveragePeak = 0

        Try

            RaiseEvent ShowMarqueProgressBar(True, $"Finding Peaks")
            Invalidate()

            Dim lTask As New Threading.Tasks.Task(Sub()
                                                      RunFFmpegAndGetOutput(_GainedFileName)
                                                  End Sub, Threading.Tasks.TaskCreationOptions.LongRunning Or Threading.Tasks.TaskCreationOptions.PreferFairness)

            lTask.Start()
            Await lTask

            Application.DoEvents()

        Catch ex As Exception
            Return False
        End Try

        Try

            Dim lPeaks As New List(Of Decimal)
            Dim lElementCount As Integer = _PeakList.Count
            ' Index 3 (the fourth entry) is skipped when _NoOfChannels is 6 or more. For example,
            ' six channels with six peaks keep five values, while five channels keep all five.
            For i As Integer = 1 To lElementCount
                'remove LFE channel level
                If i = 4 Then
                    If _NoOfChannels < 6 Then
                        lPeaks.Add(Me.GetDecimal(_PeakList(i - 1).Trim))
                    End If
                Else
                    lPeaks.Add(Me.GetDecimal(_PeakList(i - 1).Trim))
                End If

            Next
            _LowestPeak = Me.GetMinValue(lPeaks)
            _AveragePeak = Me.GetAverageValue(lPeaks)

        Catch ex As Exception

        End Try

        Return True

    End Function

    ''' <summary>
    ''' A pLimit of 0 falls back to _LowestPeak. Exceptions thrown inside the lambda resurface at
    ''' the Await and give False.
    ''' </summary>
    Public Async Function ApplyLimiterCompressor(pLimit As Decimal, pTarget As Decimal) As Task(Of Boolean)

        If pLimit = 0 Then
            pLimit = _LowestPeak
        End If

        Try

            Dim lTask As New Threading.Tasks.Task(Sub()
                                                      RunFFmpegAndSaveLimiterCompressor(_GainedFileName, pLimit, pTarget)
                                                  End Sub, Threading.Tasks.TaskCreationOptions.LongRunning Or Threading.Tasks.TaskCreationOptions.PreferFairness)

            lTask.Start()
            Await lTask

            Application.DoEvents()

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
