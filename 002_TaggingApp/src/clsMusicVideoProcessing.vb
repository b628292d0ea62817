' Walks a folder tree and writes one extended M3U playlist for each folder that holds matching
' music video files, saving every playlist in the start folder under the subfolder's name.
' StartProccessingMusicVideos checks the start folder and then recurses depth-first through
' ProcessMusicVideoDirectoryTree, which passes each folder to ProcessMusicVideoFolderFiles. A
' folder holding a single MKV media file and a single CUE sheet gets a per-track playlist built
' from the CUE entries. Other folders collect file entries into the shared mFolderMusicFileInfo
' list, which CreateM3UPlayList then writes out. IncludeMusicVideoFilesList must be set before
' starting, and CancelProcessing is checked as each folder is entered.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors

Public Class clsMusicVideoProcessing

  ''' <summary>
  ''' The same space-separated string is both the displayed list of supported types and the text
  ''' that GetNumberOfMediaFiles searches for each file's extension.
  ''' </summary>
  Private mSupportedMusicVideoFileTypes As String = "*.m2ts *.mkv *.vob *.mp4 *.avi"
  Private mFolderName As String
  Public Event FolderProcessed(sender As Object, e As EventArgs)
  Public Event MusicFileProcessed(sender As Object, e As EventArgs)

  Private mCancelProcessing As Boolean = False
  Private mLastFolderProcessed As String = ""
  Private mLastFileProcessed As String = ""

  ''' <summary>
  ''' Rebuilt for each folder and filled by ProcesssMusicVideoFiles; folders are handled one at a
  ''' time, so this field is how the file loop hands its entries back to
  ''' ProcessMusicVideoFolderFiles.
  ''' </summary>
  Private mFolderMusicFileInfo As List(Of MusicFileInfo)
  Private mPlayListFilesCreatedList As List(Of String)
  Private mIncludeMusicVideoFilesList As List(Of String)
  Private mIncludeVideoDuration As Boolean

  Public Property PlayListFilesCreatedList As List(Of String)
    Get
      Return mPlayListFilesCreatedList
    End Get
    Set(value As List(Of String))
      mPlayListFilesCreatedList = value
    End Set
  End Property

  Public Property IncludeMusicVideoFilesList As List(Of String)
    Get
      Return mIncludeMusicVideoFilesList
    End Get
    Set(value As List(Of String))
      mIncludeMusicVideoFilesList = value
    End Set
  End Property

  Public Property IncludeVideoDuration As Boolean
    Get
      Return mIncludeVideoDuration
    End Get
    Set(value As Boolean)
      mIncludeVideoDuration = value
    End Set
  End Property

  Public ReadOnly Property SupportedFileMediaTypesForProcessing As String
    Get
      Return mSupportedMusicVideoFileTypes
    End Get
  End Property

  Public ReadOnly Property LastFolderProcessed As String
    Get
      Return mLastFolderProcessed
    End Get
  End Property

  Public Property CancelProcessing As Boolean
    Get
      Return mCancelProcessing
    End Get
    Set(value As Boolean)
      mCancelProcessing = value
    End Set
  End Property

  ''' <summary>
  ''' These three options only change the media paths written into playlists; AboluteOrRelative is
  ''' compared against the exact text "Relative".
  ''' </summary>
  Public Property UseForwardSlashes As Boolean
  Public Property AboluteOrRelative As String

  Public Property RemoveDrive As Boolean

  Public Sub StartProccessingMusicVideos(pFolderName As String, pPattern As String)

    If Not Directory.Exists(pFolderName) Then
      XtraMessageBox.Show("Start Folder does Not exist", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return
    End If

    ' Reset on each run, so PlayListFilesCreatedList afterwards names only the playlists written
    ' by this run.
    mPlayListFilesCreatedList = New List(Of String)()

    ' Every playlist is written into this start folder, not into the subfolder whose files it
    ' lists.
    mFolderName = pFolderName
    Dim myFolder = New DirectoryInfo(pFolderName)
    ProcessMusicVideoDirectoryTree(myFolder)
    ' On cancel the status text is replaced and FolderProcessed is raised so a listener can show
    ' it; the finish message appears only when the walk ran to the end.
    If mCancelProcessing = True Then
      mLastFolderProcessed = "User Cancelled Processing"
      RaiseEvent FolderProcessed(Me, Nothing)
    Else
      XtraMessageBox.Show("Finished Processing")
    End If
  End Sub

  Private Sub ProcessMusicVideoDirectoryTree(pDirectory As DirectoryInfo)
    ' Checked on entry to each folder, so a cancel takes effect before the next folder, while the
    ' current folder's files are still finished.
    If mCancelProcessing = True Then Exit Sub
    ' Pre-order: a folder's own files are handled before any of its subfolders.
    ProcessMusicVideoFolderFiles(pDirectory)

    Try
      ' Subfolders are visited in name order; hidden or system folders and the recycle bin are
      ' skipped, along with everything below them.
      For Each subDir In pDirectory.GetDirectories().OrderBy(Function(x) x.Name)
        If (subDir.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 And subDir.Name <> "$RECYCLE.BIN" Then
          ProcessMusicVideoDirectoryTree(subDir)
        End If
      Next
    Catch ex As Exception
      ' An exception while listing or walking subfolders, such as denied access, shows a message
      ' and abandons this folder's remaining subfolders, while the parent's walk goes on.
      XtraMessageBox.Show("error")
    End Try
  End Sub

  Private Sub ProcessMusicVideoFolderFiles(pDirectory As DirectoryInfo)
    mFolderMusicFileInfo = New List(Of MusicFileInfo)()

    mLastFolderProcessed = pDirectory.Name

    ' The CUE path needs exactly one supported media file, which must be the folder's only .mkv,
    ' plus exactly one .cue file. For example, Concert.mkv with Concert.cue and a cover image
    ' takes it, but adding an .mp4 sends the folder through normal processing. When taken, pattern
    ' processing is skipped for that folder.
    If GetNumberOfMediaFiles(pDirectory) = 1 Then
      If pDirectory.GetFiles("*.mkv").Count = 1 Then
        Dim mCUEfileNames As FileInfo() = pDirectory.GetFiles("*.cue")
        If mCUEfileNames.Count = 1 Then
          Dim mCUEfileName As String = mCUEfileNames(0).FullName
          CreateM3UfileFromCUETrackList(ProcessCUEtoGetTracks(mCUEfileName), pDirectory.Name)
          Exit Sub
        End If
      End If
    End If

    Try
      ' Patterns run in list order, so the playlist groups all files of the first pattern before
      ' those of the next; a Nothing list makes this loop throw, and the empty handler then skips
      ' the folder without a playlist.
      For Each PatternType In mIncludeMusicVideoFilesList
        If pDirectory.GetFiles(PatternType).Count > 0 Then
          ProcesssMusicVideoFiles(pDirectory, PatternType)
        End If
      Next

      ' A folder with no matching files produces neither a playlist nor a FolderProcessed event.
      If mFolderMusicFileInfo.Count > 0 Then
        CreateM3UPlayList(pDirectory.Name, mFolderMusicFileInfo)
        RaiseEvent FolderProcessed(Me, Nothing)
      End If
      mFolderMusicFileInfo.Clear()
      mFolderMusicFileInfo = Nothing
    Catch ex As Exception

    End Try
  End Sub

  Private Sub ProcesssMusicVideoFiles(pDirectory As DirectoryInfo, pPattern As String)

    Dim mSongTitle As String
    ' DoEvents lets the UI stay responsive and lets it set CancelProcessing, though the current
    ' folder still runs to the end.
    For Each mMusicFile In pDirectory.GetFiles(pPattern).OrderByNatural(Function(x) x.Name, Nothing)
      Application.DoEvents()

      Dim FileInfo = New MusicFileInfo
      FileInfo.FullFileName = mMusicFile.FullName

      ' The title is the file name with its extension text replaced away, then passed through
      ' RemoveLeadingNumbers; a name that ends up blank is listed as Unknown.
      mSongTitle = RemoveLeadingNumbers(Replace(mMusicFile.Name, mMusicFile.Extension, ""))
      If mSongTitle.Trim <> "" Then
        FileInfo.SongTitle = mSongTitle
      Else
        FileInfo.SongTitle = "Unknown"
      End If

      If mIncludeVideoDuration = True Then
        FileInfo.PlayTimeSecs = GetMediaDuration(mMusicFile)
      Else
        ' "-1" is the value CreateM3UPlayList writes as an unknown length.
        FileInfo.PlayTimeSecs = "-1"
      End If

      FileInfo.Artist = ""
      mFolderMusicFileInfo.Add(FileInfo)

    Next
  End Sub

  ''' <summary>
  ''' Reads the Duration of the first video stream as text through MediaInfo; any failure gives an
  ''' empty string, which Val turns into 0, so the playlist also shows -1.
  ''' </summary>
  Private Function GetMediaDuration(pMusicFile As FileInfo) As String
    Try
      Using oMediaInfo As New MediaInfo(pMusicFile.FullName)
        Return GetString(oMediaInfo.Get_(StreamKind.Visual, 0, "Duration", InfoKind.Text, InfoKind.Name))
      End Using
    Catch ex As Exception
      Return ""
    End Try
  End Function

  Private Function GetNumberOfMediaFiles(pDirectory As DirectoryInfo) As Integer
    Dim mFileCount As Integer = 0
    For Each mFile In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
      ' The extension is lowercased and searched as a substring: ".mkv" is found inside "*.mkv" of
      ' the supported list. Files with no extension are never counted.
      If mFile.Extension <> "" AndAlso mSupportedMusicVideoFileTypes.Contains(mFile.Extension.Trim.ToLower) = True Then
        mFileCount = mFileCount + 1
      End If
    Next
    Return mFileCount
  End Function

  Private Sub CreateM3UPlayList(pFileName As String, pFolderMusicFileInfo As List(Of MusicFileInfo))
    'Open playlist File
    Dim inputValue = ""
    Dim mPlaylistFileName = Path.Combine(mFolderName, pFileName & ".m3u")
    Try
      Try
        ' Deleting first means the following AppendText starts a fresh file; if the delete fails,
        ' the folder gets no playlist and a message is shown.
        If File.Exists(mPlaylistFileName) = True Then
          File.Delete(mPlaylistFileName)
        End If
      Catch ex As Exception
        XtraMessageBox.Show("Can not Delete Playlist file: " & mPlaylistFileName & " - " & ex.Message)
        Exit Sub
      End Try

      Using sw As StreamWriter = File.AppendText(mPlaylistFileName) 'release this to close the filecollection
        If File.Exists(mPlaylistFileName) = True Then
          sw.WriteLine("#EXTM3U")
          For Each Item In pFolderMusicFileInfo
            sw.Write("#EXTINF:")
            ' Each entry is an EXTINF line of "length,title" followed by the media path line;
            ' empty or non-positive lengths become -1, and others go through
            ' ConvertPlayTimeInMilliSeconds.
            If Val(Item.PlayTimeSecs) <= 0 Then
              inputValue = "-1"
            Else
              inputValue = ConvertPlayTimeInMilliSeconds(Item.PlayTimeSecs)
            End If
            sw.Write(inputValue & ",")
            sw.Write(Item.SongTitle)
            sw.Write(Environment.NewLine)
            Dim mMediaFileLongName As String = Item.FullFileName
            ' RemoveDriveLetter runs when either RemoveDrive is set or relative mode is chosen;
            ' backslashes are swapped afterwards, so both options can apply to one path.
            If _RemoveDrive = True Or _AboluteOrRelative = "Relative" Then
              mMediaFileLongName = RemoveDriveLetter(mMediaFileLongName)
            End If
            If _UseForwardSlashes = True Then
              mMediaFileLongName = mMediaFileLongName.Replace("\", "/")
            End If
            sw.WriteLine(mMediaFileLongName)
          Next
        End If
      End Using
      ' Recorded only after the whole file was written without an exception.
      mPlayListFilesCreatedList.Add(mPlaylistFileName)
    Catch ex As Exception
      XtraMessageBox.Show("Error writing Playlist file: " & mPlaylistFileName & " - " & ex.Message)
    End Try

  End Sub

  Private Structure MusicFileInfo
    Public SongTitle As String
    Public FullFileName As String
    Public Artist As String
    Public PlayTimeSecs As String
  End Structure

  ''' <summary>
  ''' FILE lines set the media path, resolved against the CUE file's folder, and TITLE lines
  ''' overwrite the current name. Each INDEX 01 line adds a track carrying the latest file, the
  ''' latest title and the raw time text. A sheet-level TITLE before the first track therefore names
  ''' any track lacking its own. On an error, the tracks read so far are returned.
  ''' </summary>
  Private Function ProcessCUEtoGetTracks(pFileName As String) As List(Of clsM3Utrack)

    Dim CueTrackList = New List(Of clsM3Utrack)

    Try
      Using reader As New StreamReader(pFileName, Encoding.UTF8)

        Dim linestr As String
        Dim mMediaFileName As String = ""
        Dim mTrackName As String = ""
        Dim mArtistName As String = ""
        Dim mIndex01time As String = ""

        Do While reader.Peek() >= 0
          linestr = reader.ReadLine().Trim
          If linestr.StartsWith("FILE") Then
            mMediaFileName = Path.Combine(Path.GetDirectoryName(pFileName), GetTxtBetweenQuotes(linestr))
          ElseIf linestr.StartsWith("TITLE") Then
            mTrackName = GetTxtBetweenQuotes(linestr)
          ElseIf linestr.StartsWith("PERFORMER") Then
            mArtistName = GetTxtBetweenQuotes(linestr)
          ElseIf linestr.StartsWith("INDEX 01") Then
            mIndex01time = linestr.Replace("INDEX 01", "").Trim
            CueTrackList.Add(New clsM3Utrack With {.TrackName = mTrackName, .FileName = mMediaFileName, .StartTime = mIndex01time})
          End If
        Loop
      End Using
      Return CueTrackList
    Catch ex As Exception
      Return CueTrackList
    End Try

  End Function

  Private Function GetTxtBetweenQuotes(pInputText As String) As String

    ' The lazy match takes the first quoted span only and strips its quotes: FILE "Live Show.mkv"
    ' MATROSKA gives Live Show.mkv, and a line without quotes gives an empty string.
    Dim mRegEx As Regex = New Regex("\"".*?\""")
    Dim mMatches As MatchCollection = mRegEx.Matches(pInputText)
    If mMatches.Count > 0 Then
      Return mMatches(0).ToString.Replace("""", "")
    End If
    Return ""
  End Function

  Private Sub CreateM3UfileFromCUETrackList(pTrackList As List(Of clsM3Utrack), pFileName As String)
    'Open playlist File
    Dim inputValue = ""
    Dim mPlaylistFileName = Path.Combine(mFolderName, pFileName & ".m3u")
    Try
      Try
        If File.Exists(mPlaylistFileName) = True Then
          File.Delete(mPlaylistFileName)
        End If
      Catch ex As Exception
        XtraMessageBox.Show("Can not Delete Playlist file: " & mPlaylistFileName & " - " & ex.Message)
        Exit Sub
      End Try

      Dim mStartTimeMS As Long
      Dim mEndTimeMS As Long
      Dim mFinalEndTime As Long
      Try
        ' Each start time and the next track's start time are converted to milliseconds and stored
        ' back as text, with their difference as PlayTimeSecs. Tracks starting at 0 and 245000
        ' give the first one end 245000 and length 245000. The last track has no known end, so it
        ' gets EndTime "0" and length 0. An exception stops the conversion, leaving later tracks
        ' with raw times, and the file is still written.
        For myIndex As Integer = 0 To pTrackList.Count - 1
          If (myIndex < pTrackList.Count - 1) Then
            'There is a Next track - so get the Start time for the NExt traack = the end time = end of this track
            mStartTimeMS = GetMilliSecondsFromHHMMSSFF(pTrackList(myIndex).StartTime)
            mEndTimeMS = GetMilliSecondsFromHHMMSSFF(pTrackList(myIndex + 1).StartTime)
            pTrackList(myIndex).StartTime = mStartTimeMS.ToString
            pTrackList(myIndex).EndTime = mEndTimeMS.ToString
            pTrackList(myIndex).PlayTimeSecs = mEndTimeMS - mStartTimeMS
          Else
            mFinalEndTime = GetMilliSecondsFromHHMMSSFF(pTrackList(myIndex).StartTime)
            pTrackList(myIndex).StartTime = mFinalEndTime.ToString
            pTrackList(myIndex).EndTime = "0"
            pTrackList(myIndex).PlayTimeSecs = 0
          End If
        Next
      Catch ex As Exception

      End Try
      Using sw As StreamWriter = File.AppendText(mPlaylistFileName) 'release this to close the filecollection
        If File.Exists(mPlaylistFileName) = True Then
          ' This header line differs from the plain "#EXTM3U" used by CreateM3UPlayList.
          sw.WriteLine("#EXTCPlayListM3U::M3U")
          For Each Item In pTrackList
            sw.Write("#EXTINF:")
            If Val(Item.PlayTimeSecs) <= 0 Then
              inputValue = "-1"
            Else
              inputValue = ConvertPlayTimeInMilliSeconds(Item.PlayTimeSecs)
            End If
            sw.Write(inputValue & ",")
            sw.Write(Item.TrackName)
            sw.Write(Environment.NewLine)
            ' EndTime "0" marks the last track, whose offset line carries only its start; earlier
            ' tracks carry "start,end" in milliseconds.
            If Item.EndTime = "0" Then
              sw.Write("#EXT-KX-OFFSET:" & Item.StartTime)
            Else
              sw.Write("#EXT-KX-OFFSET:" & Item.StartTime & "," & Item.EndTime)
            End If
            sw.Write(Environment.NewLine)

            Dim mMediaFileLongName As String = Item.FileName
            If _RemoveDrive = True Or _AboluteOrRelative = "Relative" Then
              mMediaFileLongName = RemoveDriveLetter(mMediaFileLongName)
            End If
            If _UseForwardSlashes = True Then
              mMediaFileLongName = mMediaFileLongName.Replace("\", "/")
            End If
            sw.WriteLine(mMediaFileLongName)
          Next
        End If
      End Using
      ' Recorded only after every track line was written without an exception.
      mPlayListFilesCreatedList.Add(mPlaylistFileName)
    Catch ex As Exception
      XtraMessageBox.Show("Error writing Playlist file: " & mPlaylistFileName & " - " & ex.Message)
    End Try

  End Sub

End Class
