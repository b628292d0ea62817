' Sends one table row describing an audio file to a single remix or channel-layout operation,
' chosen by the first enabled option flag whose required channel count matches the row's Channels
' value. The file path is built from the row's Folder, MediaFileName and Type columns. Each
' operation runs on its own long-running task, which the method awaits so the form's message loop
' keeps running. A set mStopProcessing flag only raises a "cancel pending" label update; the
' current file is still processed.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading.Tasks

Imports DevExpress.XtraEditors
Imports VelsaVo

Imports NAudio.Wave

Partial Public Class frmRemixAudio
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Returns 0 when there is no row, and 1 otherwise, including when no branch matched and the
    ''' error box was shown.
    ''' </summary>
    Private Async Function DoRemixAsync(i As Integer, ByVal pRow As DataRow, Optional ByVal pSupressProgressUpdate As Boolean = False) As Task(Of Integer)

        Dim TempFilePath As String = ""
        Dim FileType As String = ""
        Dim Channels As String = ""

        If pRow IsNot Nothing Then

            With pRow
                ' Type is appended straight after MediaFileName with no separator, so it must
                ' carry its own dot: Folder "C:\Music", MediaFileName "Track01" and Type ".flac"
                ' give "C:\Music\Track01.flac".
                TempFilePath = IO.Path.Combine(GetString(.Item("Folder")), GetString(.Item("MediaFileName")) & GetString(.Item("Type")))
                ' Channels is kept as text and matched against string literals such as "4" in the
                ' branches below.
                Channels = GetString(.Item("Channels"))
            End With

        Else

            ' A missing row is skipped with no message and no processing.
            Return 0

        End If

        ' The ElseIf order decides the operation. Only the first enabled flag whose channel count
        ' matches runs. For a 4-channel file with both _AddSilentChannelToQuad and
        ' _MoveQuadChannelsToRear set, only the silent channel is added. For this branch, a count
        ' of 6 in _UserDefinedRemixNoOfInputChannels becomes "6" before the comparison.
        If (_UserDefinedRemix And Channels = _UserDefinedRemixNoOfInputChannels.ToString) Then

            ' The cancel flag only changes the label text here. Stopping takes effect after this
            ' file, so the file already started is never abandoned half-remixed.
            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            ' Pumping messages lets the label change repaint before the long operation starts.
            Application.DoEvents()
            ' The task is created unstarted and started on the next line. LongRunning asks the
            ' scheduler for a dedicated thread, because a whole file is processed inside the
            ' lambda. The lambda captures InputDisplay, FileProgress and RemixType and reads them
            ' when it runs.
            Dim RemixTask As New Task(Sub()
                                          'procedure to be executed in a task will be placed here
                                          _DSPOptions.RemixChannels(TempFilePath, InputDisplay, FileProgress, RemixType)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            ' Awaiting resumes on the form's context after the file is written. An exception
            ' thrown by the DSP call surfaces here and leaves the method without returning 1.
            Await RemixTask

        ElseIf _AddSilentChannelToQuad And Channels = "4" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            Dim RemixTask As New Task(Sub()
                                          ' Applies only to 4-channel files, and only when the
                                          ' user-defined remix above did not match.
                                          _DSPOptions.AddSilentChannelToQuad(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _AddSilentAddCandLFEToQuad And Channels = "4" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            Dim RemixTask As New Task(Sub()
                                          ' Shares the 4-channel condition with the branch above,
                                          ' so it runs only when _AddSilentChannelToQuad is off.
                                          _DSPOptions.AddSilentCandLFEToQuad(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _AddSilentCto5chFile And Channels = "5" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            Dim RemixTask As New Task(Sub()
                                          _DSPOptions.AddSilentCto5chFile(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _AddSilentLFEto5chFile And Channels = "5" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            Dim RemixTask As New Task(Sub()
                                          ' Reached for 5-channel files only when both
                                          ' _AddSilentCto5chFile and the branch above are off.
                                          _DSPOptions.AddSilentLFEto5chFile(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _RemoveSilentCentreChannel And Channels = "5" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            Dim RemixTask As New Task(Sub()
                                          _DSPOptions.RemoveSilentCentreChannel(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _RemoveCentreAndSubChannels And Channels = "6" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            Dim RemixTask As New Task(Sub()
                                          ' A 6-channel file with _RemoveCentreAndSubChannels set
                                          ' goes to the 5p1 variant of the centre-channel removal.
                                          _DSPOptions.RemoveSilentCentreChannel5p1(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _RemixTo5pt1From7pt1 And Channels = "8" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            Dim RemixTask As New Task(Sub()
                                          ' Only 8-channel files reach the 7.1 to 5.1 remix.
                                          _DSPOptions.Remix7pt1to5pt1(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _RemixMCHtoStereo AndAlso (Channels = "4" Or Channels = "5" Or Channels = "6" Or Channels = "8") Then

            'remix with GUI selected options
            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            ' This branch covers every multichannel count handled here (4, 5, 6 or 8). It still
            ' comes after the layout-specific branches, so any of those that is enabled for the
            ' same count wins.
            Application.DoEvents()

            Dim ResampleRate As String = ""
            ' Strips the unit from the combo text, so "24bit" becomes "24".
            Dim ResampleBitRate As String = ceResampleBits.Text.Replace("bit", "").Trim
            ' Converts the displayed kHz value to a rate in Hz, so "88.2 kHz" becomes "88.2" and
            ' then "88200". Text not listed here leaves ResampleRate empty, the same as a blank
            ' selection.
            Select Case ceReampleRate.Text.Replace("kHz", "").Trim
                Case ""
                    ResampleRate = ""
                Case "44.1"
                    ResampleRate = "44100"
                Case "48"
                    ResampleRate = "48000"
                Case "88.2"
                    ResampleRate = "88200"
                Case "96"
                    ResampleRate = "96000"
                Case "176.4"
                    ResampleRate = "176400"
                Case "192"
                    ResampleRate = "192000"
            End Select

            ' The combo values are read into plain strings above, on the form's thread. The worker
            ' task then touches only those strings and no controls.
            Dim RemixTask As New Task(Sub()
                                          ' A new mixing object is made for each file. Its path
                                          ' and resample settings must be set before
                                          ' CreateRemixedStereoTrack reads them.
                                          Dim mWaveData As New SevenPointOneMixingOptions
                                          mWaveData._FilePath = TempFilePath
                                          mWaveData.ResampleRate = ResampleRate
                                          mWaveData.ResampleBitRate = ResampleBitRate
                                          mWaveData.CreateRemixedStereoTrack()
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _InvertChannelPhase And Channels = "6" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            Dim RemixTask As New Task(Sub()
                                          ' Only 6-channel files reach the phase inversion.
                                          _DSPOptions.InvertChannelPhase(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _ConvertDTSFLACtoPCMFLAC And Channels = "2" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            Dim RemixTask As New Task(Sub()
                                          ' The DTS-to-PCM conversion is tied to rows reporting 2
                                          ' channels.
                                          _DSPOptions.ConvertDTSFLACtoPCMFLAC(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _RemixPenteo41Channels And Channels = "6" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            Dim RemixTask As New Task(Sub()
                                          _DSPOptions.RemixPenteo41Channels(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _MoveQuadChannelsToRear And Channels = "4" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            Dim RemixTask As New Task(Sub()
                                          _DSPOptions.MoveQuadChannelsToRear(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _QuadRearsToSLSR And Channels = "4" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            ' Marks that file modified times should be kept for this rear-channel move. This
            ' method never sets the flag back to False.
            _PreserveFileModifiedTimeStamps = True

            Dim RemixTask As New Task(Sub()
                                          _DSPOptions.QuadRearChannelsMovetoSLSR(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _QuadRearsToBLBR And Channels = "4" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            ' Sets the same timestamp flag as the SLSR move, this time before moving the quad
            ' rears to BL/BR.
            _PreserveFileModifiedTimeStamps = True

            Dim RemixTask As New Task(Sub()
                                          _DSPOptions.QuadRearChannelsMovetoBLBR(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _5pt1RearsToSLSR And Channels = "6" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            ' The 5.1 rear-to-side move also asks for modified times to be kept.
            _PreserveFileModifiedTimeStamps = True

            Dim RemixTask As New Task(Sub()
                                          _DSPOptions.Channels5p1RearsMovetoSLSR(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _5pt1SidesToBLBR And Channels = "6" Then

            If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
            Application.DoEvents()
            ' Same timestamp handling for moving the 5.1 sides to BL/BR.
            _PreserveFileModifiedTimeStamps = True

            Dim RemixTask As New Task(Sub()
                                          _DSPOptions.Channels5p1SidesMovetoBLBR(TempFilePath)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RemixTask.Start()
            Await RemixTask

        ElseIf _RefreshSilentChannels AndAlso (Channels = 5 Or Channels = 6) Then

            ' Here Channels is compared with the numbers 5 and 6 rather than strings, so Visual
            ' Basic converts the text "5" to a number. The inner test picks the 5.0 or 5.1
            ' refresh.
            If _RefreshSilentChannels And Channels = 5 Then

                If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
                Application.DoEvents()
                Dim RemixTask As New Task(Sub()
                                              _DSPOptions.RefreshSilentChannels5p0(TempFilePath)
                                          End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
                RemixTask.Start()
                Await RemixTask

            ElseIf _RefreshSilentChannels And Channels = 6 Then

                If mStopProcessing Then RaiseEvent UpdateLabel1("Cancel Pending Finishing Current file - " & Label1.Text)
                Application.DoEvents()
                Dim RemixTask As New Task(Sub()
                                              ' Six channels are treated as a 5.1 layout for the
                                              ' silent-channel refresh.
                                              _DSPOptions.RefreshSilentChannels5p1(TempFilePath)
                                          End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
                RemixTask.Start()
                Await RemixTask

                ' An extra message pump runs only after the 5.1 refresh, before control returns to
                ' the caller.
                Application.DoEvents()

            End If

        Else
            ' No flag matched this file's channel count, so the user is told which file was left
            ' untouched. The method still returns 1 after this.
            XtraMessageBox.Show("Nothing has been processed for: " & TempFilePath, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ' Any row that was present counts as handled, whether or not an operation ran.
        Return 1

    End Function

End Class
