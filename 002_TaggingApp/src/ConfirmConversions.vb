' Handles files dropped onto the conversion grid and chooses a path for them. A single .cue file
' is loaded into the grid and its tracks converted, a single .mkv, .mka, .mlp or .avi file is
' processed on its own, and several files are checked against the chosen output format and
' converted as a batch. The output format and the current extension are stored in form-level
' fields before any processing starts. SplitAudioIntoTracks builds an ffmpeg command that cuts one
' segment by start time and optional duration. ConversionConfirmation is a small control showing
' which file type a conversion will produce.
Imports DevExpress.XtraEditors

Partial Public Class frmConvertMKVtoFLAC
    Inherits DevExpress.XtraEditors.XtraForm

    Private Async Sub gridControl1_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles GridControl1.DragDrop
        ' Every format check below compares against the combo box text as it was when the drop
        ' happened.
        _OutputMode = cboOutputFormat.Text.Trim
        Try


            Dim filePaths As String()
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim MyGridControl As DevExpress.XtraGrid.GridControl = TryCast(sender, DevExpress.XtraGrid.GridControl)
                Dim gridv = TryCast(MyGridControl.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                ' The drop coordinates are screen-based, so they are mapped to the grid's client
                ' area before hit testing.
                Dim pt As Point = MyGridControl.PointToClient(New Point(e.X, e.Y))
                Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = gridv.CalcHitInfo(pt)

                filePaths = CType(e.Data.GetData(DataFormats.FileDrop), String())

                If filePaths.Count > 0 Then
                    ' Each dropped folder that yields files is replaced by its contents; other paths are kept.
                    filePaths = GetFilesIfDraggedObjectsAreFolders(filePaths, "ALL")
                End If
                ' The count is taken after folder expansion. A folder holding one .cue file takes
                ' the single-file branch. Zero paths fall to the batch branch, where the loop runs
                ' no times and nothing happens.
                If filePaths.Count = 1 Then
                    Dim file = New System.IO.FileInfo(filePaths(0))
                    _InputFileExtension = file.Extension.ToLower
                    If _InputFileExtension = ".cue" Then
                        LoadCUEFileInfo(filePaths(0))


                        ' Tracks are converted only when loading the cue sheet put rows into the
                        ' grid.
                        If GridView1.RowCount > 0 Then
                            ConvertCueTracks()
                        End If

                    ElseIf _InputFileExtension = ".mkv" Or _InputFileExtension = ".mka" Or _InputFileExtension = ".mlp" Or _InputFileExtension = ".avi" Then
                        Await ProcessInputFile(file.FullName)
                    End If
                Else
                    Dim intCount = 0
                    Dim NoOfFiles = filePaths.Count - 1
                    For r = 0 To NoOfFiles
                        Dim currFile = New System.IO.FileInfo(filePaths(r))
                        _InputFileExtension = currFile.Extension.ToLower
                        ' This list differs from the single-file list: it adds .mp4, .m4a, .cue,
                        ' .flac and .wav, and drops .avi. Files with other extensions are not
                        ' counted, but they stay in filePaths and are still passed to the batch
                        ' conversion.
                        If _InputFileExtension = ".mkv" Or _InputFileExtension = ".mka" Or _InputFileExtension = ".mp4" Or _InputFileExtension = ".m4a" Or _InputFileExtension = ".mlp" Or _InputFileExtension = ".cue" Or _InputFileExtension = ".flac" Or _InputFileExtension = ".wav" Then
                            If _InputFileExtension.ToLower.Contains(".m4a") And _OutputMode.ToLower = ".mkv" Then
                                XtraMessageBox.Show("MMH cannot convert .m4a files to mkv", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            ' This is a substring test. For example, input ".flac" with output
                            ' "flac" matches, so the whole drop is abandoned before anything is
                            ' converted.
                            If _InputFileExtension.ToLower.Contains(_OutputMode.ToLower) Then
                                XtraMessageBox.Show("MMH cannot convert input files to same Output type", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            If _InputFileExtension.ToLower.Contains(".mlp") And Not (_OutputMode.ToLower = "mkv" Or _OutputMode.ToLower = "mka" Or _OutputMode.ToLower = "m4a" Or _OutputMode.ToLower = "mp4") Then
                                XtraMessageBox.Show("MMH can only convert .mlp files to mkv, mka, m4a or mp4", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            Else
                                ' Counts files that passed every check. Any single rejected file
                                ' has already exited the handler.
                                intCount += 1
                            End If
                        End If
                    Next
                    If intCount > 0 Then
                        If XtraMessageBox.Show("You have selected more than one file. Do you want To convert each file To " & _OutputMode & ", without splitting each into Chapters?", "Question", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ' The number of accepted files is stored in the chapter-count field
                            ' for the batch run.
                            mNoOfChaptersInMKV = intCount
                            btnStop.Enabled = True
                            Dim filesArry As List(Of String) = filePaths.ToList
                            ' Sorting gives the batch a name order that does not depend on the
                            ' order of the drop.
                            filesArry.Sort()
                            Await ProcessMultipleFileConversions(filesArry.ToArray)
                            If mCancelProcessing Then
                                ShowAutoCloseMessageBox("Cancelled by User", 5000)
                            Else
                                ' The completion message is skipped when the source was flagged as
                                ' MPEG-H.
                                If _SourceIsMPEGH = False Then ShowAutoCloseMessageBox("Completed Conversion", 5000)
                            End If
                            EnableDisableControls()
                            btnStop.Enabled = False
                        Else
                            ' Both No and Cancel end here, and nothing is converted.
                            Dim msgbres = XtraMessageBox.Show("Cannot process multiple files unless you do so without spliting into chapters. To Split please do only 1 at a time", "Important", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            ' After an error, the controls are re-enabled and Stop is turned off, so the form is
            ' not left in its busy state.
            XtraMessageBox.Show("Error in gridControl1_DragDrop: " & ex.Message)
            EnableDisableControls()
            btnStop.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Because this is an Async Sub, it returns to its caller at the first Await. The caller cannot
    ''' wait for ffmpeg to finish or see its errors.
    ''' </summary>
    Private Async Sub SplitAudioIntoTracks(ByVal pInpuFilePath As String, ByVal pOutputFileName As String, ByVal pStartTime As Single, ByVal pDuration As Single)
        Try
            ' Removing an existing output first keeps ffmpeg from meeting a file it would
            ' otherwise ask to overwrite.
            If System.IO.File.Exists(pOutputFileName) Then
                System.IO.File.Delete(pOutputFileName)
            End If

            If pInpuFilePath.ToLower.EndsWith(".wav") Then
                ' Only 24-bit WAV sources get an explicit pcm_s24le codec. Other bit depths use
                ' ffmpeg's default encoder for the output extension.
                Dim pBitDepth As String = GetMediaAudioBitDepthOfStream(pInpuFilePath, 0)
                Dim pFFMPEGParams As String
                ' A duration of zero or less omits -t, so the segment runs from the start time to
                ' the end of the input.
                If pDuration > 0 Then
                    ' Commas become dots so that cultures using a decimal comma still give ffmpeg
                    ' readable seconds: 83,25 becomes 83.25. Placing -ss after -i seeks on the
                    ' output side, and -map_metadata -1 drops the source tags.
                    pFFMPEGParams = If(pBitDepth = "24", "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & " -t " & pDuration.ToString.Replace(",", ".") & " -acodec pcm_s24le -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34), "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & " -t " & pDuration.ToString.Replace(",", ".") & " -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34))
                Else
                    pFFMPEGParams = If(pBitDepth = "24", "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & " -acodec pcm_s24le -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34), "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & " -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34))
                End If
                Await _BGWorker.RunExeInBackGroundAsync("ffmpeg.exe", pFFMPEGParams)
            Else
                ' Non-WAV inputs get no codec option, so the output format follows the extension
                ' of pOutputFileName.
                Dim pFFMPEGParams As String = ""
                If pDuration > 0 Then
                    pFFMPEGParams = "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & " -t " & pDuration.ToString.Replace(",", ".") & " -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34)
                Else
                    pFFMPEGParams = "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & " -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34)
                End If
                Await _BGWorker.RunExeInBackGroundAsync("ffmpeg.exe", pFFMPEGParams)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in SplitAudioIntoTracks: " & ex.Message)
        End Try

    End Sub

End Class

''' <summary>
''' A fixed 300 by 100 user control that holds a single label naming the output type.
''' </summary>
Public Class ConversionConfirmation
    Inherits DevExpress.XtraEditors.XtraUserControl


    Sub New(ByVal pCurrentOutputmode As String)
        MyBase.New()
        Width = 300
        Height = 100
        Dim lblInfo As New DevExpress.XtraEditors.LabelControl
        lblInfo.Top = 40
        lblInfo.Left = 20
        lblInfo.Width = 200
        lblInfo.Font = DefaultFont
        ' With "flac" passed in, the label reads "Your conversion will create: flac files".
        lblInfo.Text = "Your conversion will create: " & pCurrentOutputmode & " files"
        Me.Controls.Add(lblInfo)


    End Sub

End Class
