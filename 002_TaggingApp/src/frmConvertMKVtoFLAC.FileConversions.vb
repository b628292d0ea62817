' Turns chapter-split output files and multi-stream source files into grid rows and conversion
' jobs. GetOutputMatroskaFilesAndLoadIntoGrid scans a folder for "Output-*" files and calls
' RemoveExistingChaptersWait on each one. In M4A mode it also remuxes each file through ffmpeg. It
' then registers every kept file in _MatroskaFilesList and adds a grid row, taking the track
' number, artist and title from the matching chapter of the source file.
' ProcessMultipleFileConversions settles on one audio stream per input and asks the user when a
' file has several streams. It then either passes the whole batch to the MPEG-H decoder form or
' converts each file in turn through clsFileConversions. Form state such as _OutputMode and
' mCancelProcessing steers all of these methods.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.Design.Serialization
Imports System.Data.SqlClient
Imports System.Diagnostics.Eventing.Reader
Imports System.Drawing.Text
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.ExceptionServices
Imports System.Runtime.Intrinsics.X86
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Imports System.Xaml.Permissions
Imports DevExpress.DataAccess.Native.RichText
Imports DevExpress.XtraEditors
Imports VelsaVo
Imports Riff = TagLib.Riff
Imports TaggingApp.clsMusicFile
Imports TaggingApp.frmConvertMKVtoFLAC.ChapterInfo

Partial Public Class frmConvertMKVtoFLAC
    Inherits DevExpress.XtraEditors.XtraForm

    Private Async Function GetOutputMatroskaFilesAndLoadIntoGrid(pOutputPath As String, pInputFile As String) As Task(Of Boolean)

        Dim OutputExt As String = ""
        Dim TagExt As String = ""

        ' OutputExt is the extension searched for on disk and TagExt is the extension the grid row
        ' is given. For example, M4A mode looks for Output-*.mka files but tags each row as .m4a,
        ' because those files are remuxed below. Any other mode returns False before the folder is
        ' read.
        Select Case _OutputMode.ToUpper
            Case "MKV"
                OutputExt = ".mkv"
                TagExt = OutputExt
            Case "MKA"
                OutputExt = ".mka"
                TagExt = OutputExt
            Case "M4A"
                OutputExt = ".mka"
                TagExt = ".m4a"
            Case Else
                Return False
        End Select

        Dim oOutputDirectory As New DirectoryInfo(pOutputPath)

        Dim ofile As New FileInfo(pInputFile)

        Dim oMKVFile As New MatroskaFile(ofile)

        oMKVFile.GetMetadata()

        Dim CurrentIndex As Integer = 0

        ' The count includes files that the duration check below skips, so TrackCount can be
        ' larger than the number of rows actually added.
        Dim NoOfChapters As Integer = oOutputDirectory.GetFiles("Output-*" & OutputExt).Count

        ' Track order follows the string order of the file names. CurrentIndex pairs the n-th kept
        ' file with the n-th chapter of the source file.
        For Each oFFile In oOutputDirectory.GetFiles("Output-*" & OutputExt).OrderBy(
                Function(x) x.Name)

            Dim Duration As String = GetMediaFileDurationInMMSS(oFFile.FullName)

            ' Files of 2 seconds or less are skipped without advancing CurrentIndex, so they do
            ' not use up a chapter.
            If GetMediaFileDurationInSeconds(oFFile.FullName) > 2.0 Then

                Await oMatroskaHelper.RemoveExistingChaptersWait(oFFile.FullName)

                Dim outputFile As String

                If _OutputMode.ToUpper = "M4A" Then

                    outputFile = oFFile.FullName.Replace(OutputExt, ".mp4")
                    ' Copies only the first audio stream without re-encoding and drops chapters.
                    ' The -strict -2 option lets ffmpeg accept experimental codecs.
                    Dim FFMpegargs As String = "-i " & _
                               """" & oFFile.FullName & """" & " -map 0:a:0 -c:a copy -strict -2 -map_chapters -1 """ & outputFile & """"

                    Await oMatroskaHelper.RunExeWithTickerProgrssAsync("ffmpeg.exe", FFMpegargs)


                    ' Ensure the file is fully released before deleting
                    Try
                        ' File.Move throws if the target already exists, so any earlier .m4a with
                        ' the same name is removed first. After the move, outputFile becomes a
                        ' bare file name, matching the Else branch.
                        If File.Exists(outputFile.Replace(".mp4", ".m4a")) Then
                            File.Delete(outputFile.Replace(".mp4", ".m4a"))
                        End If
                        File.Move(outputFile, outputFile.Replace(".mp4", ".m4a"))
                        outputFile = oFFile.Name.Replace(OutputExt, ".m4a")
                    Catch ex As Exception
                        ' Handle the error (e.g., log it, notify the user, etc.)
                        XtraMessageBox.Show("Error deleting existing file: " & outputFile & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' A failure here ends the whole scan. Rows already added stay in the grid.
                        Return False
                    End Try

                Else
                    outputFile = oFFile.Name()
                End If


                Try

                    ' Metadata is always read from the Output file found by the scan, even in M4A
                    ' mode. In that mode the Output file is deleted only after its row is built.
                    Dim oMT As New MatroskaFile(oFFile)

                    oMT.GetMetadata()

                    ' Entries are keyed by MatroskaFileID.
                    _MatroskaFilesList.Add(oMT.MatroskaFileID, oMT)

                    ' outputFile is passed for both the name arguments.
                    Dim AddedRow As DataRow = AddMatroskaChpteredFileToGrid(outputFile, outputFile, TagExt, oFFile.Directory.FullName, oMT)

                    If Not AddedRow Is Nothing Then
                        With AddedRow
                            .Item("Track") = CurrentIndex + 1
                            .Item("TrackCount") = NoOfChapters
                            .Item("Duration") = Duration
                            ' If there are fewer source chapters than kept files, this lookup
                            ' throws. The Catch below then returns False.
                            .Item("Artist") = GetString(oMKVFile.Chapters(CurrentIndex).ChapterTags("Artist"))
                            .Item("Title") = GetString(oMKVFile.Chapters(CurrentIndex).ChapterTags("Title"))
                            ' An empty chapter artist falls back to the AlbumArtist value already
                            ' present in the row.
                            If .Item("Artist") = "" And .Item("AlbumArtist") <> "" Then
                                .Item("Artist") = .Item("AlbumArtist")
                            End If

                            UpdateTrackNewName(AddedRow, _UseArtistInFileName, "")

                            ' All four tags share one Try, so a missing tag stops the assignments
                            ' after it. Earlier assignments are kept.
                            Try
                                .Item("MUSICBRAINZ_ARTISTID") = oMKVFile.Tags("MUSICBRAINZ_ARTISTID")
                                .Item("MUSICBRAINZ_ALBUMARTISTID") = oMKVFile.Tags("MUSICBRAINZ_ALBUMARTISTID")
                                .Item("MUSICBRAINZ_ALBUMID") = oMKVFile.Tags("MUSICBRAINZ_ALBUMID")
                                .Item("MUSICBRAINZ_RELEASEGROUPID") = oMKVFile.Tags("MUSICBRAINZ_RELEASEGROUPID")
                            Catch ex1 As Exception
                                ' Some MKV's do not contain the MusicBrainz Tags for Album/Release/Artist etc
                            End Try

                        End With
                    End If

                    If _OutputMode.ToUpper = "M4A" Then
                        oFFile.Delete()
                    End If

                Catch ex As Exception
                    ' Any exception while registering or filling a row ends the scan with False.
                    Return False
                End Try

                CurrentIndex += 1

            End If

        Next

        Await Task.Delay(10)

        Return True

    End Function

    Private Async Function ProcessMultipleFileConversions(pFiles() As String) As Task(Of Boolean)

        Dim BitDepth As String = ""
        Dim StreamSource As String = ""
        ' These values are not reset per file. A file with several streams keeps the BitDepth of
        ' the last single-stream file, and a file with no streams keeps the previous oStreamInfo.
        Dim oStreamInfo As String = ""

        ' File that require user selection of audio stream due to multiple streams
        _SourceIsMPEGH = False


        ' Add Each Candidate File to a lsit
        Dim oFiles As New List(Of FileToProcess)
        Dim FileCounter As Integer = 1

        ' In the case of more than one audio stream get user to select which one they with to convert
        ' so add the file to a new list
        For Each pFile In pFiles

            If mCancelProcessing Then
                Return False
            End If

            Dim ofile As New FileInfo(pFile)
            Dim InputFile As String = ofile.FullName

            ' Paths longer than 60 characters are shown as "..." followed by their last 60
            ' characters.
            Dim DisplayFileName As String = If(InputFile.Length > 60, "..." & InputFile.Substring(InputFile.Length - 60), InputFile)
            Dim AudioStreams As List(Of clsAudioStream) = GetMediaAudioStreamInfo(InputFile)

            ' A local declared without an initializer inside a VB loop keeps its value between
            ' iterations. The Else branch further down relies on this.
            Dim SelectedStreamNo As Integer

            If AudioStreams.Count = 1 Then
                SelectedStreamNo = AudioStreams(0).StreamNo
                BitDepth = AudioStreams(0).BitDepth
                oStreamInfo = AudioStreams(0).StreamInfo
                StreamSource = ""
            ElseIf AudioStreams.Count = 0 Then
                SelectedStreamNo = -1
                StreamSource = ""
            End If

            ' Check Just in case we read a file that plays no audio at all
            If AudioStreams.Count > 1 Then

                ' The signature looks like "SC2|info1|info2". Consecutive files with the same
                ' signature reuse the previous choice without a prompt. A single-stream or silent
                ' file in between resets StreamSource, which forces a new prompt.
                Dim StreamId As String = "SC" & AudioStreams.Count
                For Each oAudioStream In AudioStreams
                    StreamId += "|" & oAudioStream.StreamInfo
                Next

                If StreamId <> StreamSource Then

                    StreamSource = StreamId

                    Dim oForm As New frmSelectAudioStream("")
                    oForm.FileName = DisplayFileName & " (" & FileCounter & " Of " & pFiles.Count & ")"
                    oForm.AudioStreams = AudioStreams
                    oForm.ShowDialog(Me)


                    SelectedStreamNo = oForm.SelectedStreamNo
                    oStreamInfo = oForm.SelectedStreamInfo
                    oForm.Dispose()

                    ' A negative number means no stream was chosen, so the file is left out of
                    ' oFiles but the loop continues. Because StreamSource is already set, a
                    ' following file with identical streams also gets -1 without a prompt.
                    If SelectedStreamNo < 0 Then
                        XtraMessageBox.Show("You must Select an Audio Stream For MKVs With more than one audio stream." & vbCrLf &
                    "File: " & InputFile & " will not be converted to " & _OutputMode, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If



                Else
                    SelectedStreamNo = SelectedStreamNo ' Quick and Dirty fix, not required if variable is not asssigned above
                End If


            End If

            ' oStreamInfo holds either the only stream or the user's choice.
            If oStreamInfo.Contains("MPEG-H") Then

                ' MPEG-H uses a decoder
                _SourceIsMPEGH = True

                ' Check if MPD Decoder is in the Program Folder
                If Not File.Exists(Path.Combine(AppContext.BaseDirectory, "MPD.exe")) Then
                    XtraMessageBox.Show("MMH cannot decode MPEG-H 3D codec without a decoder", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' A missing decoder stops the entire batch, so nothing is converted.
                    Return False
                End If

            End If

            If SelectedStreamNo >= 0 Then

                Dim fpr As New FileToProcess
                With fpr
                    .FullFileName = InputFile
                    .SelectedStream = SelectedStreamNo
                    .BitDepth = BitDepth
                    .StreamType = oStreamInfo
                End With

                oFiles.Add(fpr)

            End If

            FileCounter += 1

        Next

        ' If any file is MPEG-H, every collected file, including non-MPEG-H ones, goes to
        ' frmMpegH. The method then returns True without using the normal conversion path.
        If _SourceIsMPEGH Then

            ' Check if MPD Decoder is in the Program Folder
            If Not File.Exists(Path.Combine(AppContext.BaseDirectory, "MPD.exe")) Then
                XtraMessageBox.Show("MMH cannot decode MPEG-H 3D codec without a decoder", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            frmMpegHDecoder = New frmMpegH

            ' Load FilesToProcess
            frmMpegHDecoder.FilesToProcess = oFiles

            ' Show the form
            frmMpegHDecoder.ShowDialog(Me)

            Return True

        End If

        Try

            ProgressBar1.Properties.Maximum = oFiles.Count
            ProgressBar1.EditValue = 0
            ProgressBar1.Visible = True

            Dim CurrentNumber As Integer = 1

            ' A new converter is created for each batch and shares the form's mdtFiles table for
            ' UI updates.
            oFileConversions = New clsFileConversions With {.UIDataTable = mdtFiles}

            For Each oFile In oFiles

                Dim pFileToProcess = New clsFileConversions.FileToProcess
                pFileToProcess.FullFileName = oFile.FullFileName
                pFileToProcess.BitDepth = oFile.BitDepth
                pFileToProcess.SelectedStream = oFile.SelectedStream
                pFileToProcess.StreamType = oFile.StreamType
                ' NoOfChapters is never assigned in the collection loop, so it carries the default
                ' value of FileToProcess.
                pFileToProcess.NoOfChapters = oFile.NoOfChapters

                Dim InputFile As String = oFile.FullFileName

                Dim oFileInfo As FileInfo = New FileInfo(InputFile)

                ' The extension is stored on the form in lower case, for example ".MKV" becomes
                ' ".mkv".
                _InputFileExtension = oFileInfo.Extension.ToLower
                Dim oFileFolder As String = oFileInfo.Directory.FullName

                ' Cancellation is checked only between files, so a conversion already under way
                ' finishes. The UI cleanup below still runs.
                If mCancelProcessing Then
                    Exit For
                End If

                lblAudioStream.Text = "Converting: " & InputFile & " (" & CurrentNumber & " of " & oFiles.Count & ")"

                ' Lets the label repaint before the awaited conversion starts.
                Application.DoEvents()

                ' Each conversion is awaited before the next file starts, so files are processed
                ' one at a time.
                Await oFileConversions.ProcessFileConversion(pFileToProcess, _OutputMode, _FLACCompressionLevel, gUse16BitForDDPlus)

                ProgressBar1.Increment(1)
                CurrentNumber += 1

            Next

        Catch ex As Exception
            ' An exception stops the remaining files, yet the method still returns True.
            XtraMessageBox.Show("Error:  " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        lblAudioStream.Text = ""
        ProgressBar1.Visible = False

        EnableDisableControls()


        ' The method returns True whether or not any file was converted.
        Return True

    End Function

    Private Async Sub btnReplayGain_Click(sender As Object, e As EventArgs) Handles btnReplayGain.Click

        Dim FileDoneProcessor As New clsFileVolumeeProcessor

        ' These comparisons are case-sensitive, unlike the ToUpper checks elsewhere. Only the
        ' exact values FLAC, WAV and M4A apply replay gain, using the matching extension pattern
        ' in mLastFolder. All other modes, including MKV and MKA, show the message.
        If _OutputMode = "FLAC" Then
            MarqueeProgressBarControl1.Visible = True
            Await FileDoneProcessor.ApplyReplayGainToFolderFiles(mLastFolder, "*.flac")
        ElseIf _OutputMode = "WAV" Then
            MarqueeProgressBarControl1.Visible = True
            Await FileDoneProcessor.ApplyReplayGainToFolderFiles(mLastFolder, "*.wav")
        ElseIf _OutputMode = "M4A" Then
            MarqueeProgressBarControl1.Visible = True
            Await FileDoneProcessor.ApplyReplayGainToFolderFiles(mLastFolder, "*.m4a")
        Else
            XtraMessageBox.Show("File Type not supported by Replay Gain")
            Return
        End If

        MarqueeProgressBarControl1.Visible = False

    End Sub

End Class
