' Batch-converts MPEG-H audio files into channel-based WAV or FLAC files in a sibling output
' folder. When the file list is assigned, the channel and object counts of the first file are read
' through MediaInfo to preset the layout combo. The Convert handler then walks every file and runs
' the external decoder MPD.exe (or MPOD.exe when extracting objects) on a background task. For
' some layouts it then remaps channels with ffmpeg or converts to FLAC before passing the result
' to CopyTags. Form fields carry state between these steps: the output folder fixed by the first
' file, the output pattern, the extraction flag that RunExe reads, and the cancel flag checked
' before each file.
Option Explicit On

Imports System.Drawing.Imaging
Imports System.IO
Imports System.Linq.Expressions
Imports VelsaVo
Imports System.Runtime.InteropServices
Imports MMHDatabase
Imports Downloader
Imports System.Data.Common
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Filtering.Templates
Imports System.ComponentModel

Public Class frmMpegH
    Public Event MPEGHFileConverted(ByVal pOutFileName As String)
    ''' <summary>
    ''' Files converted by btnConvert_Click, in list order.
    ''' </summary>
    Private _FilesToProcess As List(Of FileToProcess)
    Friend Property FilesToProcess() As List(Of FileToProcess)
        Get
            Return _FilesToProcess
        End Get
        Set(ByVal value As List(Of FileToProcess))
            _FilesToProcess = value
            ' Assigning the list also probes its first file to preset the layout combo, so an
            ' empty list throws here and the form's controls must already exist.
            GetChannelsAndObjectsFromFirst(_FilesToProcess.Item(0).FullFileName)
        End Set
    End Property

    ''' <summary>
    ''' Set by Cancel and by closing the form; the conversion loop checks it only before starting
    ''' each file, so a decoder that is already running finishes its current file first.
    ''' </summary>
    Private mCancelProcessing As Boolean = False
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        mCancelProcessing = True
        Me.Close()
    End Sub

    Private Sub frmMpegH_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing by any route, including the Close at the end of a finished run, stops the loop
        ' from starting another file.
        mCancelProcessing = True
    End Sub

    ''' <summary>
    ''' Set from the first file of a run: a source in folder "Album" with layout "5.1" writes to the
    ''' subfolder "Album (5.1)" inside "Album". Every later file of the same run goes there too,
    ''' wherever its own source lies.
    ''' </summary>
    Private _RemixedFolder As String = ""
    Friend ReadOnly Property RemixedFolder() As String
        Get
            Return _RemixedFolder
        End Get
    End Property

    ''' <summary>
    ''' Search pattern for the files a run leaves in RemixedFolder; reset to *.wav at the start of
    ''' each run and switched to *.flac by ConvertToFLACandCopyTags as soon as it picks a FLAC name,
    ''' even if ffmpeg then writes nothing.
    ''' </summary>
    Private _OutputFileType As String = "*.wav"
    Friend ReadOnly Property OutputFileType() As String
        Get
            Return _OutputFileType
        End Get
    End Property
    ''' <summary>
    ''' Picks a default layout from the first file only; the user can still change the combo before
    ''' converting. The checks run in a fixed order, so the object count is tested before the
    ''' channel count.
    ''' </summary>
    Private Sub GetChannelsAndObjectsFromFirst(pFileName As String)
        Dim mMetaDataObjects As Integer
        Dim mChannels As Integer = GetMediaChannels(pFileName)
        mMetaDataObjects = GetMediaObjects(pFileName)
        lblInfo.Text = "First file:  Channels: " & mChannels & "  Objects: " & mMetaDataObjects
        ' A file reporting 12 channels and 4 objects becomes Quad here, since this test comes
        ' before the 12-channel one.
        If mMetaDataObjects = 4 Then
            Me.cboChannelLayout.Text = "Quad"
        Else
            ' 12 channels with 10 objects keeps the input layout; Convert's Case Else then remaps
            ' such a file to ten channels.
            If mChannels = 12 And mMetaDataObjects = 10 Then
                Me.cboChannelLayout.Text = "Same as Input"
            Else
                If mMetaDataObjects = 6 Then
                    Me.cboChannelLayout.Text = "5.1"
                Else
                    If mMetaDataObjects = 12 Then
                        Me.cboChannelLayout.Text = "7.1.4"
                    Else
                        If mMetaDataObjects = 24 Then
                            Me.cboChannelLayout.Text = "22.2"
                        Else
                            ' Any other count, including 0 when MediaInfo fails, falls back to
                            ' Same as Input.
                            Me.cboChannelLayout.Text = "Same as Input"
                        End If
                    End If
                End If
            End If
        End If
        ' Only a warning: the combo has already been set by the chain above and nothing blocks the
        ' later run.
        If mMetaDataObjects = 17 Then
            XtraMessageBox.Show("The decoder currently cannot decode from 17 objects", "WARNING")
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the file is absent or was removed, False after showing the error; the
    ''' remap steps rename their temp file over the decoded WAV only on True.
    ''' </summary>
    Private Function DeleteFile(pFileName As String) As Boolean
        Try
            If System.IO.File.Exists(pFileName) Then
                System.IO.File.Delete(pFileName)
            End If
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error Deleting file: " & pFileName & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Reads the channel count of the first audio stream through MediaInfo; any exception is shown
    ''' and 0 comes back, so callers see a count rather than an error.
    ''' </summary>
    Private Function GetMediaChannels(pMusicFile As String) As Integer
        Try
            Using mDetails As New MediaInfo(pMusicFile)
                ' The Using block disposes the MediaInfo handle even though the value is returned
                ' from inside it.
                Return GetInt(mDetails.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name))
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaChannels: " & pMusicFile & vbCrLf & ex.Message)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Scans MediaInfo's full text report for the first line containing "Number of objects" and
    ''' takes the value after its first colon; with no such line, or after an error, 0 is returned.
    ''' </summary>
    Private Function GetMediaObjects(pMusicFile As String) As Integer
        Dim mNumberObjects As Integer = 0
        Dim mOutput As String = ""
        Try
            Using mDetails As New MediaInfo(pMusicFile)
                mOutput = mDetails.Inform
            End Using
            For Each mLine As String In mOutput.Split(vbCrLf)
                If mLine.Contains("Number of objects") Then
                    ' Val reads the leading number of the trimmed text, so "Number of objects :
                    ' 12" yields 12 and text not starting with a digit yields 0. A matching line
                    ' without a colon throws, which ends in the error message and 0.
                    mNumberObjects = Val(mLine.Split(":")(1).Trim)
                    Return mNumberObjects
                End If
            Next
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaObjects: " & pMusicFile & vbCrLf & ex.Message)
        End Try
        Return mNumberObjects
    End Function

    ''' <summary>
    ''' pOutputFileName is the decoded WAV that feeds ffmpeg. pRemixToQuad = 0 converts as is. 1
    ''' keeps channels 0-3 as quad. 4 keeps channels 0, 1, 4 and 5 as quad. 6 writes a 5.1 file with
    ''' inputs 2 and 3 moved to outputs 4 and 5, leaving outputs 2 and 3 silent. 7 writes the same
    ''' 5.1 file from inputs 0, 1, 4 and 5. Any other value runs nothing.
    ''' </summary>
    Public Function ConvertToFLACandCopyTags(pSourceM4A As String, pOutputFileName As String, Optional pRemixToQuad As Integer = 0) As Boolean
        Dim mOutPutFLACFileName = ""
        ' The decoded WAV must exist; if the decoder produced nothing, nothing is converted and
        ' False is returned.
        If System.IO.File.Exists(pOutputFileName) = False Then
            Return False
        End If
        lblProgress.Text = "Converting to FLAC and tagging"
        Application.DoEvents()
        Try
            Dim mFileName As String = System.IO.Path.GetFileNameWithoutExtension(pOutputFileName)
            ' Rewrites a leading track number: "01 - Title" has "-" at index 3, so it becomes "01.
            ' Title". Names shorter than four characters throw here and end in the error message
            ' and False.
            If mFileName.Substring(3, 1) = "-" Then
                mFileName = mFileName.Substring(0, 2) & ". " & mFileName.Substring(5)
            End If
            ' The FLAC goes into RemixedFolder next to the WAV it was made from; the WAV is left
            ' in place.
            mOutPutFLACFileName = Path.Combine(_RemixedFolder, mFileName & ".flac")
            _OutputFileType = "*.flac"
            ' MAX_PATH is compared with the full output path, not just the file name.
            If mOutPutFLACFileName.Length > MAX_PATH Then
                XtraMessageBox.Show("Warning: File path length exceeds Windows Max_Path:" & vbCrLf &
                                        mOutPutFLACFileName & vbCrLf &
                                        "MMH cannot process the file", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            ' Cleared first so that the existence check after ffmpeg only sees a file written by
            ' this call.
            If File.Exists(mOutPutFLACFileName) Then
                File.Delete(mOutPutFLACFileName)
            End If
            ' Callers pick 4 or 7 when the decoded WAV came from a 12-channel file with 4 objects
            ' decoded at its native layout, and 1 or 6 when the decoder was given -cicp:10.
            If pRemixToQuad = 0 Then
                RunExe("ffmpeg.exe", "-i """ & pOutputFileName & """ -map 0:a -acodec flac """ & mOutPutFLACFileName & """")
            Else
                If pRemixToQuad = 1 Then
                    RunExe("ffmpeg.exe", "-i """ & pOutputFileName & """ -af ""channelmap=0|1|2|3:quad"" """ & mOutPutFLACFileName & """")
                Else
                    If pRemixToQuad = 4 Then
                        RunExe("ffmpeg.exe", "-i """ & pOutputFileName & """ -af ""channelmap=0|1|4|5:quad"" """ & mOutPutFLACFileName & """")
                    Else
                        If pRemixToQuad = "6" Then
                            RunExe("ffmpeg.exe", "-i """ & pOutputFileName & """ -af ""pan=5.1|c0=c0|c1=c1|c4=c2|c5=c3"" """ & mOutPutFLACFileName & """")
                        ElseIf pRemixToQuad = 7 Then
                            RunExe("ffmpeg.exe", "-i """ & pOutputFileName & """ -af ""pan=5.1|c0=c0|c1=c1|c4=c4|c5=c5"" """ & mOutPutFLACFileName & """")
                        End If
                    End If
                End If
            End If
            ' RunExe reports no failure, so ffmpeg's success is judged only by whether the FLAC
            ' file now exists; tags are copied only then.
            If System.IO.File.Exists(mOutPutFLACFileName) Then
                CopyTags(pSourceM4A, mOutPutFLACFileName, False)
            End If
            ' True means the steps ran without an exception, not that a FLAC was written.
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error converting in ConvertToFLACandCopyTags:" & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs a program from the application's own folder, hidden, and blocks until it exits. Every
    ''' exception is swallowed, so callers check for the expected output file instead of a result.
    ''' </summary>
    Private Sub RunExe(pFileName As String, pArguments As String)
        Try
            Using process As New Process()
                process.StartInfo.CreateNoWindow = True
                process.StartInfo.UseShellExecute = False
                process.StartInfo.RedirectStandardOutput = True
                process.EnableRaisingEvents = True
                process.StartInfo.RedirectStandardError = True
                ' In object extraction mode no handler is attached, so the redirected error lines
                ' are read and dropped without touching the progress label.
                If _ObjectExtractionMode = False Then
                    AddHandler process.ErrorDataReceived, AddressOf OnErrorReceived
                End If
                process.StartInfo.FileName = System.IO.Path.Combine(AppContext.BaseDirectory, pFileName)
                process.StartInfo.Arguments = pArguments
                process.Start()
                ' Error output is read asynchronously line by line; this must follow Start.
                process.BeginErrorReadLine()
                ' When called directly, as the ffmpeg steps are, this blocks the UI thread until
                ' the program ends; decoder runs go through RunExeBGAndGetOutput instead.
                process.WaitForExit()
                If _ObjectExtractionMode = False Then
                    RemoveHandler process.ErrorDataReceived, AddressOf OnErrorReceived
                End If
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Progress parser for the redirected error stream; it runs on a background thread, not the UI
    ''' thread.
    ''' </summary>
    Private Sub OnErrorReceived(sender As Object, e As DataReceivedEventArgs)
        Dim mData As String
        Try
            mData = e.Data
        Catch ex As Exception
            Exit Sub
        End Try
        If mData IsNot Nothing Then
            Try
                ' Only lines starting with "Frames" are shown, cut after the first "]": "Frames
                ' [12/300] rest" shows "Frames [12/300]". A line with no "]" gives IndexOf -1, so
                ' the label is set to an empty string. Invoke moves the update onto the UI thread.
                If mData.StartsWith("Frames") Then
                    lblProgress.Invoke(Sub() lblProgress.Text = mData.Substring(0, mData.IndexOf("]") + 1))
                    Application.DoEvents()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows the bundled decoder's license notice as fixed text.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        XtraMessageBox.Show("MPEG-H 3D Audio Decoder" & vbCrLf &
            "   Copyright (c) [2020]-[2022] Ittiam Systems Pvt. Ltd." & vbCrLf &
            "   All rights reserved." & vbCrLf &
            vbCrLf &
            "   Redistribution and use in source and binary forms, with or without" & vbCrLf &
            "   modification, are permitted (subject to the limitations in the" & vbCrLf &
            "   disclaimer below) provided that the following conditions are met:" & vbCrLf &
            "   •" & vbTab & "Redistributions of source code must retain the above copyright" & vbCrLf &
            "   notice, this list of conditions and the following disclaimer." & vbCrLf &
            "   •" & vbTab & "Redistributions in binary form must reproduce the above copyright" & vbCrLf &
            "   notice, this list of conditions and the following disclaimer in the" & vbCrLf &
            "   documentation and/or other materials provided with the distribution." & vbCrLf &
            "   •" & vbTab & "Neither the names of Dolby Laboratories, Inc. (or its affiliates)," & vbCrLf &
            "   Ittiam Systems Pvt. Ltd. nor the names of its contributors may be used" & vbCrLf &
            "   to endorse or promote products derived from this software without" & vbCrLf &
            "   specific prior written permission." & vbCrLf &
            vbCrLf &
            "   NO EXPRESS OR IMPLIED LICENSES TO ANY PARTY'S PATENT RIGHTS ARE GRANTED" & vbCrLf &
            "   BY THIS LICENSE. YOUR USE OF THE SOFTWARE MAY REQUIRE ADDITIONAL PATENT" & vbCrLf &
            "   LICENSE(S) BY THIRD PARTIES, INCLUDING, WITHOUT LIMITATION, DOLBY" & vbCrLf &
            "   LABORATORIES, INC. OR ANY OF ITS AFFILIATES. THIS SOFTWARE IS PROVIDED" & vbCrLf &
            "   BY ITTIAM SYSTEMS LTD. AND ITS CONTRIBUTORS 'AS IS' AND ANY EXPRESS OR" & vbCrLf &
            "   IMPLIED WARRANTIES, INCLUDING, BUT NOT LIMITED TO, THE IMPLIED WARRANTIES" & vbCrLf &
            "   OF MERCHANTABILITY AND FITNESS FOR A PARTICULAR PURPOSE ARE DISCLAIMED." & vbCrLf &
            "   IN NO EVENT SHALL ITTIAM SYSTEMS LTD OR ITS CONTRIBUTORS BE LIABLE FOR" & vbCrLf &
            "   ANY DIRECT, INDIRECT, INCIDENTAL, SPECIAL, EXEMPLARY, OR CONSEQUENTIAL" & vbCrLf &
            "   DAMAGES (INCLUDING, BUT NOT LIMITED TO, PROCUREMENT OF SUBSTITUTE GOODS" & vbCrLf &
            "   OR SERVICES; LOSS OF USE, DATA, OR PROFITS; OR BUSINESS INTERRUPTION)" & vbCrLf &
            "   HOWEVER CAUSED AND ON ANY THEORY OF LIABILITY, WHETHER IN CONTRACT," & vbCrLf &
            "   STRICT LIABILITY, OR TORT (INCLUDING NEGLIGENCE OR OTHERWISE) ARISING" & vbCrLf &
            "   IN ANY WAY OUT OF THE USE OF THIS SOFTWARE, EVEN IF ADVISED OF THE" & vbCrLf &
            "   POSSIBILITY OF SUCH DAMAGE.")

    End Sub

    ''' <summary>
    ''' True only while the layout is "Extract Objects"; chosen at the start of each run and read by
    ''' RunExe to suppress progress updates.
    ''' </summary>
    Private _ObjectExtractionMode As Boolean = False
    ''' <summary>
    ''' Runs the whole batch with the button disabled. Each file is probed, decoded into
    ''' RemixedFolder and then, depending on the layout text, left as WAV, remapped with ffmpeg or
    ''' converted to FLAC. Decoder calls are awaited so the form keeps repainting, while the ffmpeg
    ''' steps run synchronously on the UI thread.
    ''' </summary>
    Private Async Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click
        Dim mNumberOfObjects As Integer
        Dim mInputChannels As Integer
        Dim mChannels As String = ""
        btnConvert.Enabled = False
        _OutputFileType = "*.wav"
        Dim mSampleSize As String

        Dim mOutputChannelLayout As String = Me.cboChannelLayout.Text.Trim
        ' Reset before the Select so that a previous Extract Objects run does not carry over.
        _ObjectExtractionMode = False
        Select Case Me.cboChannelLayout.Text
            Case "Extract Objects" : _ObjectExtractionMode = True
            Case "Stereo" : mChannels = 2
            Case "Quad" : mChannels = 10
            Case "Quad (in 5.1 file)" : mChannels = 6
            Case "5.0" : mChannels = 5
            Case "5.1" : mChannels = 6
            Case "7.1" : mChannels = 12
            Case "7.1.4" : mChannels = 19
            Case "22.2", "22.2 (7.1 bed)" ' 'Case exists - output 22.2 in WAV
            Case Else : mChannels = 0
        End Select

        ' The folder suffix uses the shortened word: "Same as Input" gives "Album (Same)".
        If mOutputChannelLayout = "Same as Input" Then mOutputChannelLayout = "Same"
        mSampleSize = "24"
        ' The sample size feeds both the decoder's -pcmsz option and the choice between pcm_s16le
        ' and pcm_s24le in the ffmpeg remaps, so both stay at the same bit depth.
        If gUse16BitForDDPlus = True Then mSampleSize = "16"
        Try
            ' One step per file, including files skipped for path length, so the bar reaches
            ' Maximum when the loop ends.
            Me.ProgressBar1.Properties.Maximum = _FilesToProcess.Count
            Me.ProgressBar1.EditValue = 0
            Me.ProgressBar1.Visible = True
            Dim mCount As Integer = 1

            Dim mSourceFileName As String

            For Each mFile As FileToProcess In _FilesToProcess
                mSourceFileName = mFile.FullFileName

                Dim mFileInfo As New IO.FileInfo(mSourceFileName)
                Dim mCommand = mFileInfo.FullName & " " & mChannels
                Try
                    ' The output folder is created only for the first file; a failure here ends
                    ' the whole run.
                    If mCount = 1 Then
                        _RemixedFolder = Path.Combine(mFileInfo.DirectoryName, mFileInfo.Directory.Name & " (" & mOutputChannelLayout & ")")
                        If Directory.Exists(_RemixedFolder) = False Then Directory.CreateDirectory(_RemixedFolder)
                    End If
                Catch ex As Exception
                    XtraMessageBox.Show("Error Creating Conversion folder:  " & _RemixedFolder & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Only the button is restored on this early exit; the progress bar stays
                    ' visible.
                    btnConvert.Enabled = True
                    Exit Sub
                End Try
                ' Checked after the folder exists, so a run cancelled at once can still leave an
                ' empty output folder.
                If mCancelProcessing Then Exit For

                ' Counts are re-read for each file because the branches below depend on that
                ' file's own values, not on the first file's.
                mInputChannels = GetMediaChannels(mSourceFileName)

                mNumberOfObjects = GetMediaObjects(mSourceFileName)

                ' Same base name with a .wav extension: "01 Song.mp4" gives "01 Song.wav" in
                ' RemixedFolder.
                Dim mOutputFileName As String = System.IO.Path.Combine(_RemixedFolder, Path.ChangeExtension(mFileInfo.Name, ".wav"))
                If mOutputFileName.Length > MAX_PATH Then
                    XtraMessageBox.Show("Warning: File path length exceeds Windows Max_Path:" & vbCrLf &
                                    mOutputFileName & vbCrLf &
                                    "MMH cannot create the output file", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Skipped files still advance the bar and mCount, so progress stays in step
                    ' with the list.
                    ProgressBar1.Increment(1)
                    mCount = mCount + 1
                    Continue For
                End If
                ' A stale WAV from an earlier run is removed so that later existence checks only
                ' see this run's output.
                If File.Exists(mOutputFileName) Then File.Delete(mOutputFileName)

                If _ObjectExtractionMode Then
                    ' Only 12- and 24-channel inputs are extracted; others are skipped with a
                    ' warning and no file is written.
                    If (mInputChannels = 12) Or (mInputChannels = 24) Then ' Ensure the file is 7.1.4 to extract 12 objected - 12 and 24 are 7.1.4.1
                        lblProgress.Text = "Extracting Objects to WAV"
                        Application.DoEvents()
                        Dim mCommandLineArguments As String
                        ' -cicp:13 is added only when a 12-channel file carries more than 12
                        ' objects: 12 channels with 16 objects get it, while 12 channels with 12
                        ' objects or any 24-channel file do not. Extracted output stays WAV and
                        ' gets no tags.
                        If (mInputChannels = 12) And (mNumberOfObjects > 12) Then ' 7.1.4.5 or more objects
                            mCommandLineArguments = "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -cicp:13 -pcmsz:" & mSampleSize

                            Await RunExeBGAndGetOutput("MPOD.exe", mCommandLineArguments)
                        Else
                            mCommandLineArguments = "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -pcmsz:" & mSampleSize

                            Await RunExeBGAndGetOutput("MPOD.exe", mCommandLineArguments)

                        End If
                    Else
                        XtraMessageBox.Show("Warning: Objects extraction limited to 12 or 24 channel files only." & vbCrLf &
                                    mOutputFileName & vbCrLf &
                                    "MMH cannot create output file", "File Skipped", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    lblProgress.Text = "Converting to WAV"
                    Application.DoEvents()
                    Select Case Me.cboChannelLayout.Text
                        Case "Quad"
                            Try

                                ' A 12-channel file with exactly 4 objects is decoded at its
                                ' native layout and channels 0, 1, 4 and 5 are kept; every other
                                ' file is decoded with -cicp:10 and its first four channels are
                                ' kept.
                                If mInputChannels = 12 And mNumberOfObjects = 4 Then
                                    Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -pcmsz:" & mSampleSize)
                                    ConvertToFLACandCopyTags(mSourceFileName, mOutputFileName, 4)
                                Else
                                    Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -cicp:10 -pcmsz:" & mSampleSize)
                                    ConvertToFLACandCopyTags(mSourceFileName, mOutputFileName, 1)
                                End If
                            Catch ex As Exception
                            End Try

                        Case "Quad (in 5.1 file)"
                            Try
                                ' Same split as Quad, but both results are written as six-channel
                                ' 5.1 FLAC files.
                                If mInputChannels = 12 And mNumberOfObjects = 4 Then
                                    Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -pcmsz:" & mSampleSize)
                                    ConvertToFLACandCopyTags(mSourceFileName, mOutputFileName, 7)
                                Else
                                    Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -cicp:10 -pcmsz:" & mSampleSize)
                                    ConvertToFLACandCopyTags(mSourceFileName, mOutputFileName, 6)
                                End If
                            Catch ex As Exception
                            End Try

                        ' The fixed layouts pass a -cicp number to the decoder and convert the WAV
                        ' to FLAC unchanged: 5.0 uses 5, 5.1 uses 6, 7.1 uses 12 and Stereo uses
                        ' 2.
                        Case "5.0"
                            Dim mNumberOfChannels As Integer = 5
                            Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -cicp:" & mNumberOfChannels.ToString & " -pcmsz:" & mSampleSize)
                            ConvertToFLACandCopyTags(mSourceFileName, mOutputFileName)
                        Case "5.1"
                            Dim mNumberOfChannels As Integer = 6
                            Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -cicp:" & mNumberOfChannels.ToString & " -pcmsz:" & mSampleSize)
                            ConvertToFLACandCopyTags(mSourceFileName, mOutputFileName)
                        Case "7.1"
                            Dim mNumberOfChannels As Integer = 12
                            Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -cicp:" & mNumberOfChannels.ToString & " -pcmsz:" & mSampleSize)
                            ConvertToFLACandCopyTags(mSourceFileName, mOutputFileName)
                        Case "Stereo"
                            Dim mNumberOfChannels As Integer = 2
                            Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -cicp:" & mNumberOfChannels.ToString & " -pcmsz:" & mSampleSize)
                            ConvertToFLACandCopyTags(mSourceFileName, mOutputFileName)
                        ' Decoded with -cicp:19, then rewritten by ffmpeg with named 7.1.4
                        ' positions for its first twelve channels; the result stays WAV and is
                        ' tagged in place.
                        Case "7.1.4"
                            Dim mNumberOfChannels As Integer = 19
                            Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -cicp:" & mNumberOfChannels.ToString & " -pcmsz:" & mSampleSize)
                            ' Replace changes every ".wav" in the path, so "01 Song.wav" becomes
                            ' "01 Song.temp.wav"; any earlier temp file is removed first.
                            Dim mTempWAVFileName As String = mOutputFileName.Replace(".wav", ".temp.wav")
                            DeleteFile(mTempWAVFileName)
                            If mSampleSize = "16" Then
                                RunExe("ffmpeg.exe", "-i """ & mOutputFileName & """ -acodec pcm_s16le -af ""pan=7.1.4|FL=c0|FR=c1|FC=c2|LFE=c3|SL=c4|SR=c5|BL=c6|BR=c7|TFL=c8|TFR=c9|TBL=c10|TBR=c11"" """ & mTempWAVFileName & """")
                            Else
                                RunExe("ffmpeg.exe", "-i """ & mOutputFileName & """ -acodec pcm_s24le -af ""pan=7.1.4|FL=c0|FR=c1|FC=c2|LFE=c3|SL=c4|SR=c5|BL=c6|BR=c7|TFL=c8|TFR=c9|TBL=c10|TBR=c11"" """ & mTempWAVFileName & """")
                            End If
                            ' The decoded WAV is replaced only when ffmpeg produced the temp file
                            ' and the original could be deleted; otherwise the untagged decoder
                            ' output is kept, and any temp file stays beside it.
                            If File.Exists(mTempWAVFileName) AndAlso DeleteFile(mOutputFileName) Then
                                File.Move(mTempWAVFileName, mOutputFileName)
                                CopyTags(mSourceFileName, mOutputFileName, False)
                            End If
                        ' Decoded with -cicp:13 and then passed through the same twelve-channel
                        ' 7.1.4 mapping, so only the decoder's first twelve channels reach the
                        ' final WAV. Plain "22.2" has no case here and goes to Case Else.
                        Case "22.2 (7.1 bed)" 'This appears that remixing to 22.2 but as with MPEG-H mobile decoder, outputs 7.1 (22.2 JOC objects)
                            Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -cicp:13 -pcmsz:" & mSampleSize)
                            'need to transpose channels because 22.2 (7.1 bed as CICP 13 out put CLfe Lvh Rvh (Lvh Rvh only for 22.2)
                            Dim mTempWAVFileName As String = mOutputFileName.Replace(".wav", ".temp.wav")
                            DeleteFile(mTempWAVFileName)
                            If mSampleSize = "16" Then
                                RunExe("ffmpeg.exe", "-i """ & mOutputFileName & """ -acodec pcm_s16le -af ""pan=7.1.4|FL=c0|FR=c1|FC=c2|LFE=c3|SL=c4|SR=c5|BL=c6|BR=c7|TFL=c8|TFR=c9|TBL=c10|TBR=c11"" """ & mTempWAVFileName & """")
                            Else
                                RunExe("ffmpeg.exe", "-i """ & mOutputFileName & """ -acodec pcm_s24le -af ""pan=7.1.4|FL=c0|FR=c1|FC=c2|LFE=c3|SL=c4|SR=c5|BL=c6|BR=c7|TFL=c8|TFR=c9|TBL=c10|TBR=c11"" """ & mTempWAVFileName & """")
                            End If
                            If File.Exists(mTempWAVFileName) AndAlso DeleteFile(mOutputFileName) Then
                                File.Move(mTempWAVFileName, mOutputFileName)
                                CopyTags(mSourceFileName, mOutputFileName, False)
                            End If
                        ' Handles "Same as Input", plain "22.2" and any other text; the decoder
                        ' runs here without -cicp.
                        Case Else
                            Try
                                Dim mCicp As Integer = -1
                                ' A 12-channel file with 10 objects is remapped to 5.1.4: inputs
                                ' 0-5 and 8-11 are kept and inputs 6 and 7 are dropped, giving a
                                ' ten-channel WAV.
                                If mInputChannels = 12 And mNumberOfObjects = 10 Then
                                    Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -pcmsz:" & mSampleSize)
                                    Dim mTempWAVFileName As String = mOutputFileName.Replace(".wav", ".temp.wav")
                                    DeleteFile(mTempWAVFileName)
                                    If mSampleSize = "16" Then
                                        RunExe("ffmpeg.exe", "-i """ & mOutputFileName & """ -acodec pcm_s16le -af ""pan=5.1.4|FL=c0|FR=c1|FC=c2|LFE=c3|BL=c4|BR=c5|TFL=c8|TFR=c9|TBL=c10|TBR=c11"" """ & mTempWAVFileName & """")
                                    Else
                                        RunExe("ffmpeg.exe", "-i """ & mOutputFileName & """ -acodec pcm_s24le -af ""pan=5.1.4|FL=c0|FR=c1|FC=c2|LFE=c3|BL=c4|BR=c5|TFL=c8|TFR=c9|TBL=c10|TBR=c11"" """ & mTempWAVFileName & """")
                                    End If
                                    If File.Exists(mTempWAVFileName) AndAlso DeleteFile(mOutputFileName) Then
                                        File.Move(mTempWAVFileName, mOutputFileName)
                                        CopyTags(mSourceFileName, mOutputFileName, False)
                                    End If
                                Else
                                    ' Otherwise the decoded WAV's own channel count decides the
                                    ' format: 6 channels go to FLAC, 12 stay WAV and only get
                                    ' tags. A failed probe returns 0 and so takes the FLAC path.
                                    Await RunExeBGAndGetOutput("MPD.exe", "-ifile:""" & mSourceFileName & """ -ofile:""" & mOutputFileName & """ -pcmsz:" & mSampleSize)
                                    Try
                                        mInputChannels = GetMediaChannels(mOutputFileName)
                                        If mInputChannels < 9 Then
                                            ConvertToFLACandCopyTags(mSourceFileName, mOutputFileName)
                                        Else
                                            CopyTags(mSourceFileName, mOutputFileName, False)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Catch ex As Exception

                            End Try
                    End Select
                End If
                ' Runs for converted files and for files skipped with a warning alike.
                lblProgress.Text = ""
                ProgressBar1.Increment(1)
                Application.DoEvents()

                mCount = mCount + 1

            Next
            ' Reaching the end, including by Exit For on cancel, closes the form; the flag is set
            ' as FormClosing would also set it.
            lblProgress.Text = "Done"
            mCancelProcessing = True
            Me.Close()
        Catch ex As Exception
            XtraMessageBox.Show("Error:  " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Reached after the Close above and after a caught error, but not after the
        ' folder-creation exit.
        ProgressBar1.Visible = False
        btnConvert.Enabled = True
    End Sub

    ''' <summary>
    ''' Moves RunExe onto a long-running task so the UI thread stays free while a decoder runs. The
    ''' Await resumes on the caller's thread, so the handler can update controls afterwards.
    ''' </summary>
    Private Async Function RunExeBGAndGetOutput(pFileName As String, pArguments As String) As Task(Of Boolean)
        Try
            Dim mTask As New Task(Sub() RunExe(pFileName, pArguments), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            mTask.Start()
            Await mTask
            ' RunExe catches its own exceptions, so True comes back once the program has ended,
            ' whatever it did.
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function

End Class
