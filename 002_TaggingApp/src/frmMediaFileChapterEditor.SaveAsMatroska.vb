' Saves the working media file as a new Matroska file through mkvmerge and can also write a cue
' sheet from the chapter table. The two button handlers ask the user to pick audio streams in a
' dialog. They then await MatroskaSaveAsAndCUECreation once per chosen stream, so the mkvmerge
' runs happen one after another. That function builds a file name from tags and channel layout
' and, for a cue, asks for album details, saving some choices through ConfigManager. It then
' assembles mkvmerge switches, runs the merge, checks the output and writes the cue from the
' mdtFiles rows. Form-level state such as mWorkingFile, _FileType, _AudioStreams and the
' _Artist/_Album fields is shared across calls.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports VelsaVo

Partial Public Class frmMediaFileChapterEditor
   Inherits DevExpress.XtraEditors.XtraForm

   ''' <summary>
   ''' Returns False when the dialog is cancelled, disk space is short, the output is missing or too
   ''' small, or the cue write throws; otherwise it returns True.
   ''' </summary>
   Private Async Function MatroskaSaveAsAndCUECreation(pMatroskaFileInfo As FileInfo, pStream As clsAudioStream, pSaveCue As Boolean, pIncludeVideoStream As Boolean) As Task(Of Boolean)

      ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
      'This function creates a Matroska (mkv or mka) file and a cue file containing the audio stream + current chapters. A cue file is only written if
      'the matroska file has chapters.
      'Parameters:
      'pMatroskaFileInfo:  A FileInfo Object for the matroska file
      'pStream: The audio stream to be used for the cue file if multiple audio streams are present (like for CDA Streams)
      'pSaveCue: true if Cue File is required
      'pIncludeVideoStream: true if video stream is to included in the new file (only applies if source file is an mkv file)
      ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

      Dim lOutputFileName As String
      ' The default base name is the source name without its extension; tags may replace it
      ' further down.
      Dim lFileName As String = Path.GetFileNameWithoutExtension(pMatroskaFileInfo.Name)
      Dim lSourceFolder As String = pMatroskaFileInfo.Directory.FullName
      Dim lOutputformat As String
      Dim lCUEfilename As String = ""
      Dim lRemoveVideoStreamAndSaveAsMKV As Boolean
      Dim lCreateMKAwithNoChapters As Boolean = False
      Dim lSaveAsMKV As Boolean
      Dim lIncludeVideoStream As Boolean
      Dim lNewFileName As String

      lOutputformat = 0

      lOutputFileName = pMatroskaFileInfo.Name
      mLastFolder = lSourceFolder

      ' This result decides which dialog checkboxes appear and whether the remove-video branch can
      ' apply.
      Dim lMediaHasVideoStream As Boolean = DoesMediaHaveVideoStream(mWorkingFile)
      If Me.oMatroskaFile IsNot Nothing Then
         With Me.oMatroskaFile
            ' AlbumArtist wins over Artist. These are form fields, so when oMatroskaFile is
            ' Nothing the values left by an earlier call are used.
            If .Tags("AlbumArtist") <> "" Then
               _Artist = .Tags("AlbumArtist")
            Else
               _Artist = .Tags("Artist")
            End If
            _Album = .Tags("Title")
            _Year = .Tags("Year")
            _Genre = .Tags("Genre")
         End With
      End If

      ' Tag-based naming needs a stream and a non-empty artist and album, giving for example
      ' "Artist - Album" after illegal characters are removed.
      If pStream IsNot Nothing AndAlso (_Artist <> "" And _Album <> "") Then
         lFileName = _Artist & " - " & _Album
         lFileName = RemoveIllegalCharacters(lFileName, False)
      End If
      Dim lChannels As String
      If pStream IsNot Nothing Then
         ' The channel count string maps to a label, for example "6" becomes "5.1". Any count not
         ' listed adds no suffix.
         Select Case pStream.Channels
            Case "8"
               lChannels = "7.1"
            Case "6"
               lChannels = "5.1"
            Case "4"
               lChannels = "Quad"
            Case "2"
               lChannels = "Stereo"
            Case Else
               lChannels = ""
         End Select

         ' Atmos in StreamInfo overrides the count label, and DTS:X is checked only when Atmos is
         ' absent.
         If pStream.StreamInfo.Contains("Atmos") Then
            lChannels = "Atmos"
         ElseIf pStream.Format.Contains("DTS:X") Then
            lChannels = "DTS:X"
         End If

      Else
         lChannels = ""
      End If

      If pSaveCue Then
         Dim lfrmG As New frmMusicCUEInfo
         With lfrmG
            .DialogTitle = "Enter Album's Tag Information for CUE file"
            .CurrentFolder = mWorkingFile
            .Artist = _Artist
            .Album = _Album
            .Year = _Year
            .Genre = _Genre
            ' The suffix goes on both the dialog default and lFileName, for example "Artist -
            ' Album (5.1)".
            If lChannels = "" Then
               .OutputFileName = lFileName
            Else
               .OutputFileName = lFileName & " (" & lChannels & ")"
               lFileName = lFileName & " (" & lChannels & ")"
            End If
            .chkCreateMKAwithNoChapters.Visible = True

            .MediaFilehasVideoStream = lMediaHasVideoStream
            If lMediaHasVideoStream = True Then
               .chkRemoveVideoStreamAndSaveAsMKV.Visible = True
               .RemoveVideoStreamAndSaveAsMKV = _RemoveVideoStreamAndSaveAsMKV
            Else
               .chkRemoveVideoStreamAndSaveAsMKV.Text = "Save as MKV and keep Chapters"
               .chkRemoveVideoStreamAndSaveAsMKV.Visible = False
            End If
            If _FileType = ".mka" Or _FileType = ".mkv" Then
               .CreateMKAwithNoChapters = _CreateMKAwithNoChapters
               ' The cue path requires free space equal to the full source length, while the
               ' no-cue path below requires only half of it.
               If CheckIsEnoughDriveSpace(pMatroskaFileInfo.Length, lSourceFolder, False) = False Then
                  XtraMessageBox.Show("Not enough disc space")
                  .Dispose()
                  Return False
               End If
            End If
         End With

         lfrmG.ShowDialog()
         ' Cancelling here returns before any file is written.
         If lfrmG.DialogResult = DialogResult.Cancel Then
            lfrmG.Dispose()
            Return False
         End If

         'Retrieve Album Tag info for CUE file from Dialog
         lIncludeVideoStream = True
         With lfrmG
            _Artist = .Artist
            _Album = .Album
            _Year = .Year
            _Genre = .Genre
            _Comment = ""

            lSaveAsMKV = .SaveAsMKV
            'Preserve filename amendment eg (2.0 Stereo)
            lFileName = .OutputFileName
            ' The new file goes beside the source under the name from the dialog.
            lOutputFileName = Path.Combine(lSourceFolder, lFileName & If(lSaveAsMKV, ".mkv", ".mka"))

            ' Matroska audio sources, and sources without video, keep only the no-chapters choice.
            ' An mkv source with video also keeps the remove-video choice. Other file types with
            ' video leave both flags False.
            If _FileType = ".mka" Or lMediaHasVideoStream = False Then
               lCreateMKAwithNoChapters = .CreateMKAwithNoChapters
               _CreateMKAwithNoChapters = lCreateMKAwithNoChapters
               ConfigManager.Write("CreateMKAwithNoChapters", CStr(lCreateMKAwithNoChapters))
               ConfigManager.Persist()
            ElseIf _FileType = ".mkv" Then
               lCreateMKAwithNoChapters = .CreateMKAwithNoChapters
               _CreateMKAwithNoChapters = lCreateMKAwithNoChapters
               lRemoveVideoStreamAndSaveAsMKV = .RemoveVideoStreamAndSaveAsMKV
               _RemoveVideoStreamAndSaveAsMKV = lRemoveVideoStreamAndSaveAsMKV
               ConfigManager.Write("RemoveVideoStreamAndSaveAsMKV", CStr(lRemoveVideoStreamAndSaveAsMKV))
               ConfigManager.Persist()
            End If
         End With
         lfrmG.Dispose()

      Else ' no CUE file saved
         ' Here lIncludeVideoStream is the inverse of pIncludeVideoStream, so the combined tests
         ' below are true exactly when the caller did not ask for video.
         lIncludeVideoStream = True
         If pIncludeVideoStream = True Then lIncludeVideoStream = False

         If lChannels <> "" Then
            lFileName = lFileName & " (" & lChannels & ")"
         End If

         If _FileType = ".mka" Or _FileType = ".mkv" Then
            If CheckIsEnoughDriveSpace(pMatroskaFileInfo.Length * 0.5, lSourceFolder, False) = False Then
               Return False
            End If

         End If
         ' An mkv source without requested video becomes .mka, an mkv source with video stays
         ' .mkv, and every other source type becomes .mka.
         If _FileType = ".mkv" And lIncludeVideoStream = True And pIncludeVideoStream = False Then
            lOutputFileName = Path.Combine(lSourceFolder, lFileName & ".mka")
         ElseIf _FileType = ".mkv" Then
            lOutputFileName = Path.Combine(lSourceFolder, lFileName & ".mkv")
         Else
            lOutputFileName = Path.Combine(lSourceFolder, lFileName & ".mka")
         End If

         ' Stops the output from overwriting the source. For example, a source "X.mka" with the
         ' same computed name is saved as "X (copy).mka"; the comparison ignores case.
         If String.Equals(lOutputFileName, pMatroskaFileInfo.FullName, StringComparison.OrdinalIgnoreCase) Then
            lOutputFileName = Path.Combine(lSourceFolder, lFileName & " (copy)" & Path.GetExtension(lOutputFileName))
         End If
      End If

      Dim lAudioParameters As String = ""

      ' In the cue path lIncludeVideoStream is always True, so --no-video is added whenever the
      ' caller passed pIncludeVideoStream False.
      If lIncludeVideoStream = True And pIncludeVideoStream = False Then
         lAudioParameters = lAudioParameters & " --no-video "
      End If

      ' The remove-video choice produces a "(no video).mkv" name, and adds "(copy)" if that full
      ' path matches the output already chosen. The --no-video check prevents adding the switch
      ' twice.
      If lMediaHasVideoStream = True And lRemoveVideoStreamAndSaveAsMKV = True And lAudioParameters.Contains("--no-video") = False Then
         lAudioParameters = lAudioParameters & " --no-video "

         lNewFileName = RemoveIllegalCharacters(lFileName, False) & " (no video)" & ".mkv"
         If Path.Combine(lSourceFolder, lNewFileName).ToLower = lOutputFileName.ToLower Then
            lNewFileName = RemoveIllegalCharacters(lFileName, False) & " (no video) (copy)" & ".mkv"
         End If

         lCUEfilename = Path.Combine(lSourceFolder, lNewFileName.Replace(".mkv", ".cue"))
         lOutputFileName = Path.Combine(lSourceFolder, lNewFileName)
      End If

      ' The no-chapters choice drops chapters from the output and picks .mkv or .mka from the
      ' dialog's SaveAsMKV value.
      If lCreateMKAwithNoChapters = True Then
         lAudioParameters = lAudioParameters & " --no-chapters "
         Dim lOutputFile As String = ""
         If lSaveAsMKV = True Then
            lOutputFile = RemoveIllegalCharacters(lFileName, False) & ".mkv"
         Else
            lOutputFile = RemoveIllegalCharacters(lFileName, False) & ".mka"
         End If

         If lOutputFile.ToLower = lOutputFileName.ToLower Then
            lOutputFile = RemoveIllegalCharacters(lFileName, False) & " (no chapters)" & ".mka"
         End If

         lCUEfilename = Path.Combine(lSourceFolder, RemoveIllegalCharacters(lFileName, False) & ".cue")
         lOutputFileName = Path.Combine(lSourceFolder, lOutputFile)
      End If

      If pStream IsNot Nothing Then
         ' Keeps only the selected audio track, numbered from one; for example, StreamNo 1
         ' produces "--audio-tracks 2". With no stream, no track filter is passed.
         lAudioParameters = lAudioParameters & " --audio-tracks " & CStr(pStream.StreamNo + 1) & " "
      End If

      Dim lOutputinfo As FileInfo

      lOutputinfo = New FileInfo(lOutputFileName)
      ProgressBarControl1.Visible = True
      lblProcessInfo.Text = "Saving: " & lFileName & lOutputinfo.Extension
      lblProcessInfo.Visible = True

      ' The meta-seek clusters option is added only when chapters are kept.
      If lAudioParameters.Contains("--no-chapters") = False Then
         lAudioParameters = lAudioParameters & " --clusters-in-meta-seek "
      End If
      ' The command runs as --output "<out>", then the switches, then the quoted source. Both
      ' paths are quoted so that names with spaces survive.
      Dim parameters As String = "--output """ & lOutputFileName & """" & lAudioParameters & """" & mWorkingFile & """"

      ' The progress bar and label are hidden only after mkvmerge completes.
      Await oMatroskaHelper.RunMKVMergeWithProgress(parameters)
      ProgressBarControl1.Visible = False
      lblProcessInfo.Visible = False


      Dim lerror As Boolean = False
      If Not System.IO.File.Exists(lOutputFileName) Then
         lerror = True
      Else
         Dim lFileSize As Long = New FileInfo(lOutputFileName).Length

         ' An output under 20000 bytes is treated the same as a missing file.
         If lFileSize < 20000 Then '<---- a bit of a hack!!
            lerror = True
         End If
      End If
      If lerror Then
         XtraMessageBox.Show("Error creating the outout file: " & lOutputFileName)
         Return False
      End If

      ' Without a cue request, the method finishes once the media file is written.
      If pSaveCue = False Then
         Return True
      End If


      'WriteCUEfile
      Dim finfo As FileInfo = New FileInfo(lOutputFileName)
      ' The cue file sits beside the output with the output's extension swapped, for example
      ' "Artist - Album.mka" becomes "Artist - Album.cue".
      lCUEfilename = Path.Combine(lSourceFolder, lOutputFileName.Replace(finfo.Extension, ".cue"))
      Dim lIndex As Integer = 1
      Dim lArtist As String = ""
      Try

         ' Each mdtFiles row becomes one cue track numbered from 1. Only the first row also writes
         ' the header, which names the output media file. If the table is empty, nothing is
         ' written but the saved message still appears.
         For Each oRow As DataRow In mdtFiles.Rows
            Dim ltitle As String = GetString(oRow.Item("Title"))
            lArtist = GetString(oRow.Item("TrackArtist"))
            ' A row without a track artist falls back to the album artist.
            If lArtist = "" Then
               lArtist = _Artist
            End If
            If lIndex = 1 Then
               WriteHeaderToCUEFile(lCUEfilename, finfo.Name, _Genre, _Year, _Artist, _Album, _Comment)
               ' StartTimeDec holds seconds and is converted to the cue time format with frames.
               WriteTrackToCUEFile(lCUEfilename, GetTimeFromSecsInCueFileFormatWithFrames(CDbl(oRow.Item("StartTimeDec"))), "1", ltitle, lArtist, CStr(lIndex))
            Else
               ' below write tracks 2
               WriteTrackToCUEFile(lCUEfilename, GetTimeFromSecsInCueFileFormatWithFrames(CDbl(oRow.Item("StartTimeDec"))), lIndex.ToString, ltitle, lArtist, CStr(lIndex))
            End If
            lIndex = lIndex + 1
         Next
         Await Task.Delay(10)

         If lCreateMKAwithNoChapters = False Then
            XtraMessageBox.Show("Cue file Saved: " & lCUEfilename)
         Else
            XtraMessageBox.Show("Cue file Saved (and chapterless mka file created: " & lCUEfilename)
         End If
      Catch ex As Exception
         XtraMessageBox.Show("Error writing CUE file: " & lCUEfilename & " - " & ex.Message)
         Return False
      End Try

      Return True

   End Function
   ''' <summary>
   ''' Lets the user choose streams, a cue file and video inclusion. If no stream is chosen, one
   ''' save runs with no stream, so tag-based renaming and the audio track filter are skipped.
   ''' </summary>
   Private Async Sub btnSaveAsMKA_Click(sender As Object, e As EventArgs) Handles btnSaveAsMKA.Click

      If _AudioStreams Is Nothing Then
         XtraMessageBox.Show("There are no Audio Streams in this file", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
         Exit Sub
      End If

      Dim lFileInfo As New FileInfo(mWorkingFile)
      Dim lCreateACUEFile As Boolean = False
      Dim lIncludeVideoStream As Boolean = False
      Dim lSelectedstreams As List(Of clsAudioStream)

      If _AudioStreams.Count > 0 Then
         Dim lFrmStream As New frmSelectAudioStream("MultiSelect")
         With lFrmStream
            .FileName = ""
            .StreamSelectMode = "MultSelect"
            .AudioStreams = _AudioStreams
            .OutputFormat = "MKV"
            .chkCreateCUE.Visible = True
            ' The include-video checkbox appears only for sources that have a video stream.
            If MediaHaseVideoStream(mWorkingFile) = True Then
               .chkIncludeVideo.Visible = True
            End If
         End With

         If lFrmStream.ShowDialog(Me) = DialogResult.Cancel Then
            lFrmStream.Dispose()
            Exit Sub
         End If
         lCreateACUEFile = lFrmStream.CreateACUEFile
         lIncludeVideoStream = lFrmStream.IncludeVideo
         lSelectedstreams = lFrmStream.SelectedStreams
         lFrmStream.Dispose()
         If lSelectedstreams.Count = 0 Then

            Await MatroskaSaveAsAndCUECreation(lFileInfo, Nothing, lCreateACUEFile, lIncludeVideoStream)

            Exit Sub
         End If

         ' Each selected stream gets its own awaited run, and each run can raise its own cue
         ' dialog.
         For Each pStream As clsAudioStream In lSelectedstreams

            Await MatroskaSaveAsAndCUECreation(lFileInfo, pStream, lCreateACUEFile, lIncludeVideoStream)

         Next
      ElseIf _AudioStreams.Count = 1 Then
         Await MatroskaSaveAsAndCUECreation(lFileInfo, Nothing, lCreateACUEFile, lIncludeVideoStream)
      End If

      ' lSelectedstreams stays Nothing only when _AudioStreams is empty, and then a single save
      ' runs with no stream.
      If lSelectedstreams Is Nothing Then
         Await MatroskaSaveAsAndCUECreation(lFileInfo, Nothing, lCreateACUEFile, lIncludeVideoStream)
      End If

   End Sub
   ''' <summary>
   ''' Extracts each chosen audio stream to its own file without a cue; choosing no stream does
   ''' nothing.
   ''' </summary>
   Private Async Sub btnExtractAudio_Click(sender As Object, e As EventArgs) Handles btnExtractAudio.Click

      If _AudioStreams Is Nothing Then
         XtraMessageBox.Show("There are no Audio Streams in this file", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
         Exit Sub
      End If

      Dim lFileInfo As New FileInfo(mWorkingFile)


      If _AudioStreams.Count > 0 Then
         Dim lFrmStream As New frmSelectAudioStream("MultiSelect+SelectAudioExtractType")

         lFrmStream.FileName = ""
         lFrmStream.StreamSelectMode = "MultSelect"
         lFrmStream.AudioStreams = _AudioStreams
         lFrmStream.OutputFormat = "MKV"
         If lFrmStream.ShowDialog(Me) = DialogResult.Cancel Then
            lFrmStream.Dispose()
            Exit Sub
         End If
         Dim lSelectedstreams As List(Of clsAudioStream) = lFrmStream.SelectedStreams
         lFrmStream.Dispose()
         If lSelectedstreams.Count <= 0 Then
            Exit Sub
         End If

         For Each pStream As clsAudioStream In lSelectedstreams
            ' Passing False for video adds --no-video, so an mkv source is written as .mka.
            Await MatroskaSaveAsAndCUECreation(lFileInfo, pStream, False, False)

         Next
      End If


   End Sub

End Class
