' Lets the user pick a new default audio stream for the working media file and writes that choice
' into the file. The click handler opens a selection dialog on the cached _AudioStreams list. For
' .mp4 and .m4a files it hands the change to an FFmpeg helper; for other files it runs mkvpropedit
' through oMatroskaHelper. Afterwards it re-reads the streams, so the label,
' _CurrentFefaultAudioStream and the confirmation message all reflect what the file now reports.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Text.Json
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports DevExpress.Drawing
Imports DevExpress.Utils.Behaviors.Common
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout.Utils
Imports FanartTv
Imports MMHDatabase.tblNewMedialManager_Result
Imports Newtonsoft.Json
Imports VelsaVo.modGlobalFunctions
Imports TaggingApp.frmMMH

Partial Public Class frmMediaFileChapterEditor
    Inherits DevExpress.XtraEditors.XtraForm

    Public Delegate Sub DebugPrintEventHandler(ByVal ptext As String)
    Public Delegate Sub ProgressChangedEventHandler(ByVal pProgress As Integer)



    Private Async Sub btnSetAudioStream_Click(sender As Object, e As EventArgs) Handles btnSetAudioStream.Click

        Dim mCommand As String
        Dim vResult As Boolean


        ' A Nothing stream list means the streams were never read, so the handler stops before
        ' opening the dialog.
        If _AudioStreams Is Nothing Then
            XtraMessageBox.Show("There are no Audio Streams in this file", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If _AudioStreams.Count > 0 Then

            Dim result = -1

            Dim frm As New frmSelectAudioStream("")
            With frm
                .FileName = ""
                .StreamSelectMode = "CHANGEDEFAULT"
                .AudioStreams = _AudioStreams
                .OutputFormat = "MKV"
            End With
            frm.ShowDialog(Me)

            ' Only a non-negative stream number that differs from the current default leads to any
            ' change to the file.
            result = frm.SelectedStreamNo

            If _CurrentFefaultAudioStream <> result Then


                If result > -1 Then

                    If result = _CurrentFefaultAudioStream Then
                        Await Task.Delay(10)
                    Else

                        Dim pFile = New IO.FileInfo(mWorkingFile)

                        ' The extension is lower-cased first, so ".MP4" also takes the FFmpeg
                        ' route.
                        If pFile.Extension.ToLower = ".mp4" Or pFile.Extension.ToLower = ".m4a" Then
                            RunFFmpegChangeDEfaultAudio(pFile, result)

                        Else

                            ' The streams are read from the file again rather than taken from the
                            ' cache, so the clearing command covers every audio track the file now
                            ' has.
                            Dim intStreams As List(Of clsAudioStream) = GetMediaAudioStreamInfo(mWorkingFile)

                            If intStreams IsNot Nothing Then
                                ' mkvpropedit numbers audio tracks from 1, so three streams give
                                ' "--edit track:a1 ... track:a2 ... track:a3", each with
                                ' flag-default=0.
                                Dim currIndex As Integer = 1
                                mCommand = """" & mWorkingFile & """"
                                For Each mStream In intStreams
                                    mCommand &= " --edit track:a" & currIndex & " --set flag-default=0"
                                    currIndex += 1
                                Next

                                If mCommand.Contains("--edit") Then
                                    vResult = Await oMatroskaHelper.RunExeAndWaitAsync("mkvpropedit.exe", mCommand)
                                End If

                            End If


                            ' Running this after all flags are cleared leaves exactly one default.
                            ' The selected number is zero-based, so stream 1 becomes "track:a2".
                            mCommand = """" & mWorkingFile & """" & " --edit track:a" & result + 1 & " --set flag-default=1 "
                            vResult = Await oMatroskaHelper.RunExeAndWaitAsync("mkvpropedit.exe", mCommand)

                            Application.DoEvents()

                        End If

                        _AudioStreams = GetMediaAudioStreamInfo(mWorkingFile)

                        ' Resetting to -1 means that if no stream reports "(Default)", no default
                        ' is recorded.
                        _CurrentFefaultAudioStream = -1

                        If _AudioStreams IsNot Nothing Then
                            For Each mStream In _AudioStreams
                                Application.DoEvents()

                                If mStream.StreamInfo.Contains("(Default)") Then

                                    lblAudioStream.Enabled = True
                                    _CurrentFefaultAudioStream = mStream.StreamNo
                                    lblAudioStream.Text = "Default Audio Stream: " & mStream.StreamInfo.Replace("(Default)", "")

                                End If
                            Next
                        End If

                        ' Success is confirmed only when the re-read default matches the chosen
                        ' stream, not from the tool's return value.
                        If _CurrentFefaultAudioStream = result Then
                            XtraMessageBox.Show("Default Audio Stream saved to:" & vbNewLine &
                                                frm.SelectedStreamInfo, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If

                    End If
                End If

            End If

            ' The dialog is disposed only after its SelectedStreamInfo has been used in the
            ' message above.
            frm.Dispose()

        Else
            XtraMessageBox.Show("There is only One Audio stream in the current file", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub


End Class
