' Walks a folder tree and, for each folder holding video files with one of the listed extensions,
' writes a shared concert.nfo and one <musicvideo> NFO per video, and can also rewrite the
' metadata of .mkv and .mp4 files through ffmpeg. Artist, concert and year come from the folder
' name, from NFO files already in the folder, or from an input dialog, and are kept in class
' fields so one folder's values become the next folder's defaults. Each per-video NFO gets a track
' and title, a copy of the concert.nfo body, and stream details read with MediaInfo. Progress goes
' out through the FolderProcessed, NFOCreated and NFOWarningMessage events, and the
' CancelProcessing flag is checked between folders. GetTagsFromConcertNFO and its line helpers
' read a concert.nfo back into tag lists.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports DevExpress.XtraEditors
Imports MMHDatabase
Imports VelsaVo
Imports Newtonsoft.Json

Public Class clsMusicVideoNFOs
    ''' <summary>
    ''' Runs the ffmpeg tagging command in TagVideoFileWithFFmpeg; no other member of this class
    ''' uses it.
    ''' </summary>
    Private WithEvents _BGWorker As clsBGWorker = New clsBGWorker
    Private mRootFolderName As String
    ''' <summary>
    ''' Set to the folder's name just before FolderProcessed is raised, so a handler can read it
    ''' through LastFolderProcessed.
    ''' </summary>
    Private mLastFolderProcessed As String = ""
    ''' <summary>
    ''' Tested with String.Contains against the trimmed, lower-cased extension, so an extension
    ''' passes when its text appears anywhere in this string, e.g. ".mkv" or ".ts".
    ''' </summary>
    Private mFileMediaTypesToProcess As String = ".m2ts .mkv .vob .mp4 .avi .ts"
    ''' <summary>
    ''' Checked before each folder and between subfolders. The CancelProcessing property, or a
    ''' cancelled info dialog through its ProcessingCancelled value, can set it; StartProcessing
    ''' clears it.
    ''' </summary>
    Private mCancelProcessing As Boolean = False
    ''' <summary>
    ''' When True the info dialog opens only if artist, concert or year is blank; when False it
    ''' opens for each folder that holds video files.
    ''' </summary>
    Private mShowDialogIfDataMissing As Boolean = False
    ''' <summary>
    ''' Raised after a folder's per-video NFOs are written, with Nothing as the EventArgs.
    ''' </summary>
    Public Event FolderProcessed(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Carries the bare NFO file name when an NFO is written, but the full video path after ffmpeg
    ''' tagging.
    ''' </summary>
    Public Event NFOCreated(pNFOfilename As String)
    ''' <summary>
    ''' Reports skipped folders and file delete or write errors; no exception reaches the caller
    ''' through it.
    ''' </summary>
    Public Event NFOWarningMessage(pWarningMessage As String)

    ''' <summary>
    ''' Artist, concert, year and genre are shared across folders: ProcessMusicDirectory starts each
    ''' folder from them and stores the accepted values back.
    ''' </summary>
    Private mArtist As String
    Private mConcertName As String
    Private mYear As String
    Private mGenre As String
    ''' <summary>
    ''' Set only through the TMDBID property; it goes into concert.nfo only on the
    ''' dialog-after-missing-data path, and is passed to ffmpeg tagging.
    ''' </summary>
    Private mTMDBID As String
    ''' <summary>
    ''' Passed to the info dialog; StartProcessing sets it to True whatever the caller wrote.
    ''' </summary>
    Private mInBatchMode As Boolean = False

    ''' <summary>
    ''' When True, ProcessFolderMediaFiles also rewrites the metadata of .mkv and .mp4 files with
    ''' ffmpeg after writing their NFOs.
    ''' </summary>
    Private mTagSupportedFiles As Boolean

    ''' <summary>
    ''' The setter calls Trim on the value, so it must not be Nothing.
    ''' </summary>
    Public Property Artist As String
        Get
            Return mArtist
        End Get
        Set(value As String)
            mArtist = value.Trim
        End Set
    End Property

    Public Property ConcertName As String
        Get
            Return mConcertName
        End Get
        Set(value As String)
            mConcertName = value.Trim
        End Set
    End Property
    ''' <summary>
    ''' Stored as given, without the trimming that Artist and ConcertName get.
    ''' </summary>
    Public Property Year As String
        Get
            Return mYear
        End Get
        Set(value As String)
            mYear = value
        End Set
    End Property

    Public Property Genre As String
        Get
            Return mGenre
        End Get
        Set(value As String)
            mGenre = value
        End Set
    End Property

    Public Property TMDBID As String
        Get
            Return mTMDBID
        End Get
        Set(value As String)
            mTMDBID = value
        End Set
    End Property

    Public WriteOnly Property InBatchMode As Boolean
        Set(value As Boolean)
            mInBatchMode = value
        End Set
    End Property

    ''' <summary>
    ''' UI code can set this while a run is in progress, because the folder loops call
    ''' Application.DoEvents; the walk stops at its next check.
    ''' </summary>
    Public Property CancelProcessing As Boolean
        Get
            Return mCancelProcessing
        End Get
        Set(value As Boolean)
            mCancelProcessing = value
        End Set
    End Property

    Public ReadOnly Property LastFolderProcessed As String
        Get
            Return mLastFolderProcessed
        End Get
    End Property

    Public Property TagSupportedFiles As Boolean
        Get
            Return mTagSupportedFiles
        End Get
        Set(value As Boolean)
            mTagSupportedFiles = value
        End Set
    End Property
    ''' <summary>
    ''' Processes the start folder itself, then each subfolder tree in name order. Batch mode is
    ''' forced on. Artist, concert and year are not reset, so values from a previous run or
    ''' folder are the defaults of the next, unless its folder name or NFO gives them.
    ''' </summary>
    Public Sub StartProcessing(pStartFolder As String, pShowDialogIfDataMissing As Boolean)
        ' A missing start folder is reported with a message box, not through NFOWarningMessage,
        ' and nothing is processed.
        If Not Directory.Exists(pStartFolder) Then
            XtraMessageBox.Show("Start Folder does Not exist", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        mShowDialogIfDataMissing = pShowDialogIfDataMissing
        ' Cleared so a cancel from an earlier run does not stop this one at once.
        mCancelProcessing = False


        mInBatchMode = True
        mRootFolderName = pStartFolder
        Dim rootdirectory As New DirectoryInfo(pStartFolder)

        ' The root is handled here, outside ProcessDirectoryTree's Try, and its direct children
        ' are walked below without the hidden, system and $RECYCLE.BIN filter that applies from
        ' the next level down.
        ProcessMusicDirectory(rootdirectory)
        For Each subDirectory As DirectoryInfo In rootdirectory.GetDirectories().OrderBy(Function(x) x.Name)
            If mCancelProcessing Then Exit Sub
            ProcessDirectoryTree(subDirectory)
        Next
    End Sub

    ''' <summary>
    ''' Depth-first walk: the folder itself first, then its children in name order, each through
    ''' this same method.
    ''' </summary>
    Private Sub ProcessDirectoryTree(pDirectory As DirectoryInfo)
        ' A folder that cannot be read, such as one with access denied, is reported and
        ' skipped, and the walk goes on with the next folder.
        Try
            ProcessMusicDirectory(pDirectory)
        Catch ex As UnauthorizedAccessException
            RaiseEvent NFOWarningMessage("Folder: " & pDirectory.Name & " Not processed - " & ex.Message)
        End Try

        ' Any failure while listing or walking the children is swallowed, which ends the walk of
        ' this folder's remaining children without a warning.
        Try
            For Each currDirectory As DirectoryInfo In pDirectory.GetDirectories().OrderBy(Function(x) x.Name)
                If mCancelProcessing Then Exit For
                ' Both attribute bits must be clear; a folder that is only hidden or only system
                ' is skipped together with its whole subtree.
                If (currDirectory.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 _
                And currDirectory.Name <> "$RECYCLE.BIN" Then
                    ProcessDirectoryTree(currDirectory)
                End If
                ' Lets the UI repaint and handle a cancel click between subfolders.
                Application.DoEvents()
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Variant of ProcessMusicDirectory that reuses an existing concert.nfo as is and, when none
    ''' exists, offers the scraper form before asking for minimum data; its per-video NFOs are built
    ''' by ProcessFolderMediaFiles2 from concert.nfo alone, and no ffmpeg tagging is done.
    ''' </summary>
    Public Sub ProcessMusicDirectoryNew(pDirectory As DirectoryInfo, Optional pScrapingInBatchMode As Boolean = False)
        Dim folderArtist As String = ""
        Dim folderAlbum As String = ""
        Dim folderYear As String = ""
        Dim folderGenre As String = ""

        If mCancelProcessing Then Exit Sub
        If DoesFolderContainMediaFiles(pDirectory) = False Then
            RaiseEvent NFOWarningMessage("Folder: " & pDirectory.Name & " Does Not contain any supported video files")
            Exit Sub
        End If

        ' With a concert.nfo already present no dialog is shown; its tags are copied straight into
        ' the per-video NFOs.
        If File.Exists(Path.Combine(pDirectory.FullName, "concert.nfo")) Then
            ProcessFolderMediaFiles2(pDirectory)
            Exit Sub
        End If

        ' Yes opens the scraper form, No falls through to the minimum-data dialog below, and
        ' Cancel or closing the box leaves this folder untouched.
        Dim res = XtraMessageBox.Show("The master 'Concert.nfo' file doesn't exist. You can Scrape this Concerts now oo just enter minimum data" & vbCrLf &
                                      "Do you want to Scrape? Click: 'Yes' to Scrape " & " Click: No to just enter minimum data Click: Cancel to Abort NFO creation", "More Data Required", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
        If res = DialogResult.Yes Then
            Dim sf As New frmMusicVideoScraper2 With {
                .ScrapingInBatchMode = False,
                .CurrentFolderToProcess = pDirectory,
                .ArtistName = mArtist,
                .ConcertName = mConcertName
            }
            sf.ShowDialog()
            sf.Dispose()

            ' If concert.nfo exists once the scraper form closes, the folder is finished from it;
            ' otherwise the flow continues to minimum data entry.
            If File.Exists(Path.Combine(pDirectory.FullName, "concert.nfo")) Then
                ProcessFolderMediaFiles2(pDirectory)
                Exit Sub
            End If

        ElseIf res <> DialogResult.No Then
            Exit Sub
        End If
        Application.DoEvents()

        ' Folder-name values are parsed here every time.
        GetArtistTitleAndYearFromFileFolderName(pDirectory.Name, mArtist, mConcertName, mYear, "")
        ' No concert.nfo exists at this point, so each value comes from the first other .nfo in
        ' the folder that has it, or else from the field just filled from the folder name.
        folderArtist = GetValueFromNFO(pDirectory, "artist", mArtist)
        folderAlbum = GetValueFromNFO(pDirectory, "album", mConcertName)
        folderYear = GetValueFromNFO(pDirectory, "year", mYear)
        ' Genre has no carried-over default here.
        folderGenre = GetValueFromNFO(pDirectory, "genre", "")

        If mShowDialogIfDataMissing = True Then
            If ReturnTrueIfMinimumDataIsMissing(folderArtist, folderAlbum, folderYear, folderGenre) Then
                Dim mi As New frmMusicVideoInfo
                mi.InBatchMode = mInBatchMode
                mi.CurrentFolder = "Folder Name: " & pDirectory.Name
                mi.Artist = folderArtist
                mi.ConcertName = folderAlbum
                mi.Year = folderYear
                mi.Genre = folderGenre
                mi.ShowDialog()

                ' ProcessingCancelled decides whether the whole run stops or only this folder is
                ' skipped.
                If mi.DialogResult = DialogResult.Cancel Then
                    mCancelProcessing = mi.ProcessingCancelled
                    mi.Dispose()
                    Exit Sub
                End If

                mArtist = mi.Artist
                mConcertName = mi.ConcertName
                mYear = mi.Year
                mGenre = mi.Genre
                mi.Dispose()

                ' Only this branch includes the id tag in the concert tags.
                Dim mtags As New List(Of clsNFOtag) From
                {
                    New clsNFOtag With {.TagName = "artist", .TagValue = mArtist},
                    New clsNFOtag With {.TagName = "album", .TagValue = mConcertName},
                    New clsNFOtag With {.TagName = "title", .TagValue = mArtist & ": " & mConcertName},
                    New clsNFOtag With {.TagName = "tbmid", .TagValue = mTMDBID},
                    New clsNFOtag With {.TagName = "year", .TagValue = mYear},
                    New clsNFOtag With {.TagName = "genre", .TagValue = mGenre}
                }
                CreateConcertNfoFileNew(pDirectory.FullName, mtags)
            Else
                ' No concert.nfo is written on this branch, so the check after the dialogs finds
                ' none and reports the folder as not processed.
                mArtist = folderArtist
                mConcertName = folderAlbum
                mYear = folderYear
                mGenre = folderGenre
            End If
        Else
            ' With the option off the dialog opens for each folder, prefilled with the values
            ' found.
            Dim mi As New frmMusicVideoInfo
            mi.InBatchMode = mInBatchMode
            mi.CurrentFolder = "Folder Name: " & pDirectory.Name
            mi.Artist = folderArtist
            mi.ConcertName = folderAlbum
            mi.Year = folderYear
            mi.Genre = folderGenre
            mi.ShowDialog()

            If mi.DialogResult = DialogResult.Cancel Then
                mCancelProcessing = mi.ProcessingCancelled
                mi.Dispose()
                Exit Sub
            End If

            mArtist = mi.Artist
            mConcertName = mi.ConcertName
            mYear = mi.Year
            mGenre = mi.Genre
            mi.Dispose()

            Dim mtags As New List(Of clsNFOtag) From
                {
                    New clsNFOtag With {.TagName = "artist", .TagValue = mArtist},
                    New clsNFOtag With {.TagName = "album", .TagValue = mConcertName},
                    New clsNFOtag With {.TagName = "title", .TagValue = mArtist & ": " & mConcertName},
                    New clsNFOtag With {.TagName = "year", .TagValue = mYear},
                    New clsNFOtag With {.TagName = "genre", .TagValue = mGenre}
                }
            CreateConcertNfoFileNew(pDirectory.FullName, mtags)
        End If
        Application.DoEvents()

        ' Per-video NFOs are built only from a concert.nfo, so without one the folder is reported
        ' and left.
        If File.Exists(Path.Combine(pDirectory.FullName, "concert.nfo")) = True Then
            ProcessFolderMediaFiles2(pDirectory)

        Else
            RaiseEvent NFOWarningMessage("Folder: " & pDirectory.Name & " Not processed - no Artist and Concert name provided")
        End If
        If mCancelProcessing Then Exit Sub

    End Sub

    ''' <summary>
    ''' Writes one NFO per video in name order. A folder with exactly one video gets an NFO without
    ''' a track number and finishes at once; otherwise tracks are numbered 1, 2, 3 in name order.
    ''' </summary>
    Private Sub ProcessFolderMediaFiles2(pDirectory As DirectoryInfo)
        Dim trackcount As Integer = 1
        If GetNumberOfMediaFiles(pDirectory) = 1 Then
            ' Only the first file that passes the extension test is handled, which is the single
            ' video counted above.
            For Each fi As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
                If fi.Extension <> "" AndAlso mFileMediaTypesToProcess.Contains(fi.Extension.Trim.ToLower) Then
                    Application.DoEvents()
                    Dim name = Replace(fi.Name, fi.Extension, "")
                    CreateNfoFile2(pDirectory.FullName, fi, "NoTrackNumber")
                    If mTagSupportedFiles Then
                        If (fi.Extension.ToLower = ".mkv") Or (fi.Extension.ToLower = ".mp4") Then

                        End If
                    End If
                    mLastFolderProcessed = pDirectory.Name
                    RaiseEvent FolderProcessed(Me, Nothing)
                    Exit Sub
                End If
            Next

        Else

            For Each fi As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
                If fi.Extension <> "" AndAlso mFileMediaTypesToProcess.Contains(fi.Extension.Trim.ToLower) Then
                    Application.DoEvents()
                    Dim name = Replace(fi.Name, fi.Extension, "")
                    CreateNfoFile2(pDirectory.FullName, fi, trackcount.ToString)
                    If mTagSupportedFiles Then
                        If (fi.Extension.ToLower = ".mkv") Or (fi.Extension.ToLower = ".mp4") Then

                        End If
                    End If
                    trackcount += 1
                End If
            Next

        End If
        ' trackcount passes 1 only after at least one video was numbered, so a folder without
        ' videos raises no FolderProcessed.
        If trackcount > 1 Then
            mLastFolderProcessed = pDirectory.Name
            RaiseEvent FolderProcessed(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Builds "&lt;video name&gt;.nfo" next to the video, with a title from the file name, the
    ''' concert.nfo body and stream details.
    ''' </summary>
    Private Sub CreateNfoFile2(pDirectory As String, pVideoFile As FileInfo, pTrack As String)
        ' Replace removes every occurrence of the extension text, not only the final one:
        ' "Live.mp4 Show.mp4" gives "Live Show".
        Dim FileWithOutExt As String = Replace(pVideoFile.Name, pVideoFile.Extension, "")
        Dim NFOFileName As String = FileWithOutExt & ".nfo"
        Dim songTitle = FileWithOutExt

        Try
            ' The old NFO is removed first because File.AppendText below would otherwise add a
            ' second document to it; if it cannot be deleted the video gets no new NFO.
            If File.Exists(Path.Combine(pDirectory, NFOFileName)) Then
                File.Delete(Path.Combine(pDirectory, NFOFileName))
            End If
        Catch ex As Exception
            RaiseEvent NFOWarningMessage("Error deleting NFO file: " & Path.Combine(pDirectory, NFOFileName) & " - " & ex.Message)
            Exit Sub
        End Try

        ' mkvpropedit with an empty chapter file name removes the chapters from the .mkv itself
        ' before its NFO is written.
        If pVideoFile.Extension.ToLower = ".mkv" Then
            RunMKVpropedit($"""{pVideoFile.FullName}"" --chapters """"")
        End If

        Try
            ' A name with a dot as third character and no space after it gets one: "01.Intro"
            ' becomes "01. Intro". Names shorter than four characters throw in Substring, and the
            ' title stays as is.
            If FileWithOutExt.Substring(2, 1) = "." Then
                If FileWithOutExt.Substring(3, 1) <> " " Then
                    songTitle = FileWithOutExt.Substring(0, 3) & " " & FileWithOutExt.Substring(3)
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            ' AppendText creates the file, so the existence check inside the Using passes once the
            ' file opens.
            Using sw As StreamWriter = File.AppendText(Path.Combine(pDirectory, NFOFileName))
                If File.Exists(Path.Combine(pDirectory, NFOFileName)) Then
                    sw.WriteLine("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>")
                    sw.WriteLine("<musicvideo>")
                    ' "NoTrackNumber" is the sentinel for a single-video folder, which gets no
                    ' <track> element.
                    If pTrack <> "NoTrackNumber" Then
                        WriteSimpleTagTagWithData(sw, "track", pTrack)
                    End If

                    WriteSimpleTagTagWithData(sw, "title", songTitle)
                    ' Copied after title so the concert tags follow the per-video ones and the
                    ' concert file's own title and track lines are left out.
                    CopyTagsFromConcertNFOfile(sw, pDirectory)
                    AddCodecTags(sw, pVideoFile)
                    sw.WriteLine("</musicvideo>")
                End If
            End Using
            ' Raised with the bare file name, not its full path.
            RaiseEvent NFOCreated(NFOFileName)
        Catch ex As Exception
            RaiseEvent NFOWarningMessage("Error writing: " & Path.Combine(pDirectory, NFOFileName) & " file - " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Per-folder flow: gather artist, concert, year and genre from carried values, the folder name
    ''' and existing NFOs; confirm or ask for them in the info dialog; make sure concert.nfo exists;
    ''' then write per-video NFOs with ProcessFolderMediaFiles.
    ''' </summary>
    Public Sub ProcessMusicDirectory(pDirectory As DirectoryInfo)
        ' Artist, concert and year default to the values left by the previous folder; genre
        ' starts empty. GetValueFromNFO below replaces them only when an NFO in this folder
        ' supplies a value.
        Dim folderArtist As String = mArtist
        Dim folderAlbum As String = mConcertName
        Dim folderYear As String = mYear
        Dim folderGenre As String = ""

        Dim tmpartist As String
        Dim tmpconcertname As String
        Dim tmpyear As String
        Dim tmpgenre As String

        If mCancelProcessing Then Exit Sub

        If DoesFolderContainMediaFiles(pDirectory) = False Then
            RaiseEvent NFOWarningMessage("Folder: " & pDirectory.Name & " Does Not contain any supported video files")
            Exit Sub
        End If

        ' Folder-name parsing runs when no concert.nfo exists and the name contains one of the
        ' two separator forms; its artist, concert and year replace those carried over.
        If File.Exists(Path.Combine(pDirectory.FullName, "concert.nfo")) = False Then
            If pDirectory.Name.Contains(" - ") Or pDirectory.Name.Contains(" ‎– ") Then
                GetArtistTitleAndYearFromFileFolderName(pDirectory.Name, folderArtist, folderAlbum, folderYear, "")
            End If
        End If

        Application.DoEvents()

        ' GetValueFromNFO looks in concert.nfo first, then in the other .nfo files, and keeps the
        ' value passed in only when both give nothing.
        folderArtist = GetValueFromNFO(pDirectory, "artist", folderArtist)
        folderAlbum = GetValueFromNFO(pDirectory, "album", folderAlbum)
        folderYear = GetValueFromNFO(pDirectory, "year", folderYear)
        folderGenre = GetValueFromNFO(pDirectory, "genre", folderGenre)

        If mShowDialogIfDataMissing = True Then
            If ReturnTrueIfMinimumDataIsMissing(folderArtist, folderAlbum, folderYear, folderGenre) = True Then
                Dim mi As New frmMusicVideoInfo
                mi.InBatchMode = mInBatchMode
                mi.CurrentFolder = "Folder Name: " & pDirectory.Name
                mi.Artist = folderArtist
                mi.ConcertName = folderAlbum
                mi.Year = folderYear
                mi.Genre = folderGenre
                mi.ShowDialog()

                ' ProcessingCancelled decides whether the whole run stops or only this folder is
                ' skipped.
                If mi.DialogResult = DialogResult.Cancel Then
                    mCancelProcessing = mi.ProcessingCancelled
                    Exit Sub
                Else
                    mArtist = mi.Artist
                    mConcertName = mi.ConcertName
                    mYear = mi.Year
                    mGenre = mi.Genre

                    ' Only this branch includes the id tag in the concert tags.
                    Dim mtags As New List(Of clsNFOtag) From
                    {
                        New clsNFOtag With {.TagName = "artist", .TagValue = mArtist},
                        New clsNFOtag With {.TagName = "album", .TagValue = mConcertName},
                        New clsNFOtag With {.TagName = "title", .TagValue = mArtist & ": " & mConcertName},
                        New clsNFOtag With {.TagName = "tbmid", .TagValue = mTMDBID},
                        New clsNFOtag With {.TagName = "year", .TagValue = mYear},
                        New clsNFOtag With {.TagName = "genre", .TagValue = mGenre}
                    }

                    ' Rewrites concert.nfo from scratch with the dialog values, replacing any
                    ' existing one.
                    CreateConcertNfoFileNew(pDirectory.FullName, mtags)
                End If
            Else
                ' Values found without the dialog are adopted as they stand; the concert.nfo for
                ' them is written by the fallback below.
                mArtist = folderArtist
                mConcertName = folderAlbum
                mYear = folderYear
                mGenre = folderGenre
            End If
        Else
            Dim mi As New frmMusicVideoInfo
            mi.InBatchMode = mInBatchMode
            mi.CurrentFolder = "Folder Name: " & pDirectory.Name
            mi.Artist = folderArtist
            mi.ConcertName = folderAlbum
            mi.Year = folderYear
            mi.Genre = folderGenre
            mi.ShowDialog()

            If mi.DialogResult = DialogResult.Cancel Then
                mCancelProcessing = mi.ProcessingCancelled
                Exit Sub
            Else
                mArtist = mi.Artist
                mConcertName = mi.ConcertName
                mYear = mi.Year
                mGenre = mi.Genre

                Dim mtags As New List(Of clsNFOtag) From
                {
                    New clsNFOtag With {.TagName = "artist", .TagValue = mArtist},
                    New clsNFOtag With {.TagName = "album", .TagValue = mConcertName},
                    New clsNFOtag With {.TagName = "title", .TagValue = mArtist & ": " & mConcertName},
                    New clsNFOtag With {.TagName = "year", .TagValue = mYear},
                    New clsNFOtag With {.TagName = "genre", .TagValue = mGenre}
                }

                CreateConcertNfoFileNew(pDirectory.FullName, mtags)
            End If
        End If
        Application.DoEvents()

        ' Fallback when no concert.nfo exists yet, as on the no-dialog branch: artist and concert
        ' come from the fields, year and genre from the values found for this folder.
        If File.Exists(Path.Combine(pDirectory.FullName, "concert.nfo")) = False Then
            Dim mtags As New List(Of clsNFOtag) From
            {
                New clsNFOtag With {.TagName = "artist", .TagValue = mArtist},
                New clsNFOtag With {.TagName = "album", .TagValue = mConcertName},
                New clsNFOtag With {.TagName = "title", .TagValue = mArtist & ": " & mConcertName},
                New clsNFOtag With {.TagName = "year", .TagValue = folderYear},
                New clsNFOtag With {.TagName = "genre", .TagValue = folderGenre}
            }

            CreateConcertNfoFileNew(pDirectory.FullName, mtags)
        End If

        ' The dialog may have set cancel, so checked again before any file is written.
        If mCancelProcessing Then Exit Sub

        ' Both artist and concert must be non-empty; year and genre may be blank, and
        ' ProcessFolderMediaFiles gets the field values.
        If mArtist <> "" And mConcertName <> "" Then
            ProcessFolderMediaFiles(pDirectory, "*.*", mArtist, mConcertName, mGenre, mYear, mTMDBID)
        Else
            RaiseEvent NFOWarningMessage("Folder: " & pDirectory.Name & " Not processed - no Artist and Concert name provided")
        End If
    End Sub

    ''' <summary>
    ''' Genre is not part of the minimum: blank artist, album or year alone triggers the dialog.
    ''' Each argument must not be Nothing, since Trim is called on it.
    ''' </summary>
    Private Function ReturnTrueIfMinimumDataIsMissing(ArtistName As String, AlbumName As String, Year As String, Genre As String) As Boolean
        If ArtistName.Trim = "" Or AlbumName.Trim = "" Or Year.Trim = "" Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Looks up one tag for a folder in three steps: the first line of concert.nfo containing
    ''' "&lt;key&gt;", then the first other .nfo in name order whose /musicvideo element has that
    ''' child, then the value passed in.
    ''' </summary>
    Public Function GetValueFromNFO(pDirectory As DirectoryInfo, pKey As String, pCurrentValue As String) As String
        Dim rvalue As String = ""

        Try
            If File.Exists(Path.Combine(pDirectory.FullName, "concert.nfo")) Then
                Dim vid = File.ReadAllLines(Path.Combine(pDirectory.FullName, "concert.nfo"), Encoding.UTF8)
                For Each l In vid
                    If l.Contains("<" & pKey & ">") Then
                        ' The trimmed line minus its open and close tags is decoded: "
                        ' <year>1985</year>" gives "1985". Only the first matching line counts, so
                        ' a repeated tag such as genre yields its first value.
                        rvalue = GetCleanXMLstring(l.Trim.Replace("<" & pKey & ">", "").Replace("</" & pKey & ">", ""))
                        Exit For
                    End If
                Next
            Else
                rvalue = ""
            End If
        Catch ex As Exception
            rvalue = ""
        End Try

        ' Other NFOs are parsed as real XML; a file that fails to load counts as giving nothing
        ' and the search goes on with the next one.
        If rvalue = "" Then
            For Each nfofile As FileInfo In pDirectory.GetFiles("*.nfo").OrderBy(Function(x) x.Name)
                If nfofile.Name <> "concert.nfo" Then
                    Dim NFOdoc = New XmlDocument()
                    Try
                        NFOdoc.Load(nfofile.FullName)
                        Dim NFOnode = NFOdoc.SelectSingleNode("/musicvideo")
                        If NFOnode IsNot Nothing Then
                            If NFOnode.Item(pKey) IsNot Nothing Then
                                rvalue = GetString(NFOnode.Item(pKey).InnerText).Trim
                            End If
                        End If
                    Catch ex As Exception
                        rvalue = ""
                    End Try
                    NFOdoc = Nothing
                    If rvalue <> "" Then Exit For
                End If
            Next
        End If

        ' VB string comparison treats Nothing as "", so a Nothing current value also falls through
        ' and "" is returned.
        If rvalue = "" And pCurrentValue <> "" Then
            Return pCurrentValue
        End If

        Return rvalue
    End Function

    ''' <summary>
    ''' Loads concert.nfo as XML and reads its tmdbid element; a missing file, unreadable XML or
    ''' absent element each leave pTMDBID as "".
    ''' </summary>
    Private Sub GetTMDBIDFromNFO(pDirectory As DirectoryInfo, ByRef pTMDBID As String)
        Try
            If File.Exists(Path.Combine(pDirectory.FullName, "concert.nfo")) = True Then
                Dim NFOdoc = New XmlDocument()
                Try
                    NFOdoc.Load(Path.Combine(pDirectory.FullName, "concert.nfo"))
                    Dim NFOnode = NFOdoc.SelectSingleNode("/musicvideo")
                    pTMDBID = NFOnode("tmdbid").InnerText
                Catch ex As Exception
                    pTMDBID = ""
                End Try

            Else
                pTMDBID = ""
            End If
        Catch ex As Exception
            pTMDBID = ""
        End Try
    End Sub

    ''' <summary>
    ''' Returns at the first file whose extension passes the same test used in
    ''' ProcessFolderMediaFiles.
    ''' </summary>
    Private Function DoesFolderContainMediaFiles(pDirectory As DirectoryInfo) As Boolean
        For Each fi As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
            If fi.Extension <> "" AndAlso mFileMediaTypesToProcess.Contains(fi.Extension.Trim.ToLower) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Uses the same extension test, so this count matches the files the per-video loops handle.
    ''' </summary>
    Private Function GetNumberOfMediaFiles(pDirectory As DirectoryInfo) As Integer
        Dim rvalue As Integer = 0
        For Each fi As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
            If fi.Extension <> "" AndAlso mFileMediaTypesToProcess.Contains(fi.Extension.Trim.ToLower) Then
                rvalue += 1
            End If
        Next
        Return rvalue
    End Function
    ''' <summary>
    ''' Same NFO flow as ProcessFolderMediaFiles2, and additionally tags .mkv and .mp4 files with
    ''' ffmpeg when TagSupportedFiles is set. One video gets no track number in its NFO; several are
    ''' numbered 1, 2, 3 in name order.
    ''' </summary>
    Private Sub ProcessFolderMediaFiles(pDirectory As DirectoryInfo, pPattern As String, pArtistName As String, pAlbumName As String, pGenre As String, pYear As String, pTMDBID As String)
        Dim trackcount As Integer = 1
        If GetNumberOfMediaFiles(pDirectory) = 1 Then
            For Each fi As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
                If fi.Extension <> "" AndAlso mFileMediaTypesToProcess.Contains(fi.Extension.Trim.ToLower) Then
                    Application.DoEvents()
                    Dim name = Replace(fi.Name, fi.Extension, "")
                    CreateNfoFile(pDirectory.FullName, fi, "NoTrackNumber", pArtistName, pAlbumName, pGenre, pYear, pTMDBID)
                    If mTagSupportedFiles Then
                        If (fi.Extension.ToLower = ".mkv") Or (fi.Extension.ToLower = ".mp4") Then
                            ' In the single-video case the ffmpeg track value is still "1"
                            ' although the NFO has no <track>.
                            TagVideoFile(fi, trackcount.ToString, pArtistName, pAlbumName, pGenre, pYear, pTMDBID)
                        End If
                    End If
                    mLastFolderProcessed = pDirectory.Name
                    RaiseEvent FolderProcessed(Me, Nothing)
                    Exit Sub
                End If
            Next

        Else

            For Each fi As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
                If fi.Extension <> "" AndAlso mFileMediaTypesToProcess.Contains(fi.Extension.Trim.ToLower) Then
                    Application.DoEvents()
                    Dim name = Replace(fi.Name, fi.Extension, "")
                    ' The NFO is written before tagging, so its stream details come from the file
                    ' as it was before ffmpeg rewrote it.
                    CreateNfoFile(pDirectory.FullName, fi, trackcount.ToString, pArtistName, pAlbumName, pGenre, pYear, pTMDBID)
                    If mTagSupportedFiles Then
                        If (fi.Extension.ToLower = ".mkv") Or (fi.Extension.ToLower = ".mp4") Then
                            TagVideoFile(fi, trackcount.ToString, pArtistName, pAlbumName, pGenre, pYear, pTMDBID)
                        End If
                    End If
                    trackcount += 1
                End If
            Next
        End If

        ' trackcount passes 1 only after at least one video was numbered, so a folder without
        ' videos raises no FolderProcessed.
        If trackcount > 1 Then
            mLastFolderProcessed = pDirectory.Name
            RaiseEvent FolderProcessed(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Writes the per-video NFO the same way as CreateNfoFile2; its body is copied from
    ''' concert.nfo, as in that method.
    ''' </summary>
    Private Sub CreateNfoFile(pDirectory As String, pVideoFile As FileInfo, pTrack As String, pArtist As String, pAlbum As String, pGenre As String, pYear As String, pTMDBID As String)
        Dim FileWithOutExt As String = Replace(pVideoFile.Name, pVideoFile.Extension, "")
        Dim NFOFileName As String = FileWithOutExt & ".nfo"
        Dim songTitle = FileWithOutExt

        Try
            ' The old NFO is removed first because File.AppendText below would otherwise add a
            ' second document to it.
            If File.Exists(Path.Combine(pDirectory, NFOFileName)) Then
                File.Delete(Path.Combine(pDirectory, NFOFileName))
            End If
        Catch ex As Exception
            RaiseEvent NFOWarningMessage("Error deleting NFO file: " & Path.Combine(pDirectory, NFOFileName) & " - " & ex.Message)
            Exit Sub
        End Try

        ' mkvpropedit with an empty chapter file name removes the chapters from the .mkv itself.
        If pVideoFile.Extension.ToLower = ".mkv" Then
            RunMKVpropedit($"""{pVideoFile.FullName}"" --chapters """"")
        End If

        If pArtist = "ACDC" Then
            pArtist = "AC/DC"
        End If
        If pArtist = "ELO" Then
            pArtist = "Electric Light Orchestra"
        End If

        If pGenre = "" Then
            pGenre = "Music Video"
        End If

        Try
            ' "01.Intro" becomes "01. Intro"; names shorter than four characters throw in
            ' Substring and keep their title.
            If FileWithOutExt.Substring(2, 1) = "." Then
                If FileWithOutExt.Substring(3, 1) <> " " Then
                    songTitle = FileWithOutExt.Substring(0, 3) & " " & FileWithOutExt.Substring(3)
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            Using sw As StreamWriter = File.AppendText(Path.Combine(pDirectory, NFOFileName))
                If File.Exists(Path.Combine(pDirectory, NFOFileName)) Then
                    sw.WriteLine("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>")
                    sw.WriteLine("<musicvideo>")
                    If pTrack <> "NoTrackNumber" Then WriteSimpleTagTagWithData(sw, "track", pTrack)
                    WriteSimpleTagTagWithData(sw, "title", songTitle)
                    CopyTagsFromConcertNFOfile(sw, pDirectory)
                    AddCodecTags(sw, pVideoFile)
                    sw.WriteLine("</musicvideo>")
                End If
            End Using
            RaiseEvent NFOCreated(NFOFileName)
        Catch ex As Exception
            RaiseEvent NFOWarningMessage("Error writing: " & Path.Combine(pDirectory, NFOFileName) & " file - " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces concert.nfo with the given tags in list order and returns True on success; errors
    ''' go to a message box and return False instead of raising NFOWarningMessage.
    ''' </summary>
    Public Function CreateConcertNfoFileNew(pDirectory As String, pNFOTags As List(Of clsNFOtag)) As Boolean
        ' Written as "concert.nfo", the name the checks elsewhere use (file names are
        ' case-sensitive on Linux).
        Dim nfoPath = Path.Combine(pDirectory, "concert.nfo")
        Try
            If File.Exists(nfoPath) Then
                File.Delete(nfoPath)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error deleting existing NFO file: " & nfoPath & " - " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Try
            Using sw As StreamWriter = File.AppendText(nfoPath)
                If File.Exists(nfoPath) Then
                    sw.WriteLine("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>")
                    sw.WriteLine("<musicvideo>")
                    For Each t In pNFOTags
                        ' A TagValue of "CLOSE_TAG" writes a closing tag; CloseTag True writes a
                        ' full element, anything else a lone opening tag without its value.
                        ' Example: actor (CloseTag False), name "X" (CloseTag True), actor
                        ' "CLOSE_TAG" give "<actor>", "<name>X</name>", "</actor>".
                        If t.TagValue = "CLOSE_TAG" Then
                            WriteSimplUnclosedTag(sw, "/" & t.TagName, "")
                        Else
                            If t.CloseTag Then
                                WriteSimpleTagTagWithData(sw, t.TagName, t.TagValue)
                            Else
                                WriteSimplUnclosedTag(sw, t.TagName, t.TagValue)
                            End If
                        End If
                    Next
                    sw.WriteLine("</musicvideo>")
                End If
            End Using
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error writing: " & nfoPath & " file - " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' When concert.nfo exists, its title, artist, album, year, genre and, if given, tmdbid are
    ''' updated in place and the method returns, so the artist renames below apply only to a newly
    ''' written file.
    ''' </summary>
    Public Sub CreateConcertNfoFile(pDirectory As String, pTitle As String, pArtist As String, pAlbum As String, ptmdbid As String, pYear As String, pGenre As String)
        Dim nfoPath = Path.Combine(pDirectory, "concert.nfo")
        Try
            If File.Exists(nfoPath) Then
                UpdateConcertNfoFile(nfoPath, pTitle, pArtist, pAlbum, ptmdbid, pYear, pGenre)
                Exit Sub
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error deleting NFO file: " & nfoPath & " - " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Only these exact artist strings are renamed; "acdc" or "ELO " stay as given.
        If pArtist = "ACDC" Then
            pArtist = "AC/DC"
        End If
        If pArtist = "ELO" Then
            pArtist = "Electric Light Orchestra"
        End If


        Try
            Using sw As StreamWriter = File.AppendText(nfoPath)
                If File.Exists(nfoPath) Then
                    sw.WriteLine("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>")
                    sw.WriteLine("<musicvideo>")
                    WriteSimpleTagTagWithData(sw, "title", pTitle)
                    WriteSimpleTagTagWithData(sw, "artist", pArtist)
                    WriteSimpleTagTagWithData(sw, "album", pAlbum)
                    WriteSimpleTagTagWithData(sw, "year", pYear)
                    ' genre is written three times: the given value, then "Music" and "Concert".
                    ' GetValueFromNFO's line reader and UpdateNFONode both see only the first.
                    WriteSimpleTagTagWithData(sw, "genre", pGenre)
                    WriteSimpleTagTagWithData(sw, "tmdbid", ptmdbid)
                    WriteSimpleTagTagWithData(sw, "genre", "Music")
                    WriteSimpleTagTagWithData(sw, "genre", "Concert")
                    WriteSimpleTagTagWithData(sw, "director", "")
                    WriteSimpleTagTagWithData(sw, "studio", "")
                    WriteSimpleTagTagWithData(sw, "runtime", "0")
                    WriteSimpleTagTagWithData(sw, "playcount", "0")
                    WriteSimpleTagTagWithData(sw, "watched", "false")
                    WriteSimpleTagTagWithData(sw, "outline", "")
                    WriteSimpleTagTagWithData(sw, "plot", "")
                    sw.WriteLine("</musicvideo>")
                End If
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error writing: " & nfoPath & " file - " & ex.Message)
        End Try
    End Sub

    Private Sub WriteSimpleTagTagWithData(pWriter As StreamWriter, pTag As String, pValue As String)
        ' The value is written XML-escaped, e.g. "Salt & Pepper" as "Salt &amp; Pepper"; the
        ' line readers below take it back with GetCleanXMLstring.
        Select Case pTag
            ' Children of an actor block get the deeper indent so the nested lines read as one
            ' block.
            Case "name", "role", "thumb"
                pWriter.WriteLine("       <" & pTag & ">" & GetEscapedXMLstring(pValue) & "</" & pTag & ">")
            Case Else
                pWriter.WriteLine("    <" & pTag & ">" & GetEscapedXMLstring(pValue) & "</" & pTag & ">")
        End Select

    End Sub
    ''' <summary>
    ''' Writes only "&lt;tag&gt;"; the value never appears in the output. A caller passes a name
    ''' starting with "/" to get a closing tag.
    ''' </summary>
    Private Sub WriteSimplUnclosedTag(pWriter As StreamWriter, pTag As String, pValue As String)
        If pValue = "CLOSE_TAG" Then
            pWriter.WriteLine("    <" & pTag & ">")
        Else
            pWriter.WriteLine("    <" & pTag & ">")
        End If

    End Sub

    ''' <summary>
    ''' Copies concert.nfo into a per-video NFO line by line, raw and still escaped. The first two
    ''' lines (the XML declaration and opening root tag as the writers here produce them) are
    ''' skipped, and any line containing &lt;title&gt;, a lower-cased &lt;track&gt;, or
    ''' "musicvideo&gt;" (the closing root tag) is dropped.
    ''' </summary>
    Private Sub CopyTagsFromConcertNFOfile(pWriter As StreamWriter, pDirectory As String)

        If File.Exists(Path.Combine(pDirectory, "concert.nfo")) Then
            Dim NFO = File.ReadAllLines(Path.Combine(pDirectory, "concert.nfo"), Encoding.UTF8)
            Dim count As Integer = 1
            For Each l In NFO
                If count > 2 Then
                    ' The track test is lower-cased but the title test is not, so "<Title>" would
                    ' be copied.
                    If l.ToLower.Contains("<track>") Or l.Contains("<title>") Or l.Contains("musicvideo>") Then

                    Else
                        pWriter.Write(l)
                        pWriter.Write(Environment.NewLine)
                    End If
                End If
                count += 1
            Next
        Else
            ' Without a concert.nfo a minimal default set is written in its place.
            WriteSimpleTagTagWithData(pWriter, "director", "")
            WriteSimpleTagTagWithData(pWriter, "studio", "")
            WriteSimpleTagTagWithData(pWriter, "runtime", "0")
            WriteSimpleTagTagWithData(pWriter, "playcount", "0")
            WriteSimpleTagTagWithData(pWriter, "watched", "false")
        End If

    End Sub
    ''' <summary>
    ''' Appends a &lt;fileinfo&gt; block with the first video stream's details and one &lt;audio&gt;
    ''' block per audio stream, read with MediaInfo. Any failure, such as a file MediaInfo cannot
    ''' open, ends the method silently, and the NFO may then hold a partial block.
    ''' </summary>
    Private Sub AddCodecTags(pWriter As StreamWriter, pMusicFile As FileInfo)
        Dim AudioCodec As String = ""
        Dim AudioNextCodec As String = ""

        Try
            Dim Audiochannels As String = ""
            Dim AudioStreams As Integer
            Dim AudioFirstCodec As String = ""
            Using MI As New MediaInfo(pMusicFile.FullName)
                Dim Duration = MI.Get_(StreamKind.Visual, 0, "Duration", InfoKind.Text, InfoKind.Name)

                Try
                    If Duration <> "" Then
                        ' MediaInfo gives milliseconds; integer division gives whole seconds, e.g.
                        ' "215467" becomes 215. If the conversion throws, the raw text is kept.
                        Dim durationinsecs As Integer = CType(Duration, Integer) \ 1000
                        Duration = durationinsecs.ToString
                    Else
                        Duration = "0"
                    End If
                Catch ex As Exception

                End Try

                pWriter.WriteLine("    <fileinfo>")
                pWriter.WriteLine("       <streamdetails>")
                pWriter.WriteLine("         <video>")
                pWriter.WriteLine("            <aspect>" & MI.Get_(StreamKind.Visual, 0, "PixelAspectRatio", InfoKind.Text, InfoKind.Name) & "</aspect>")
                pWriter.WriteLine("            <codec>" & MI.Get_(StreamKind.Visual, 0, "Format", InfoKind.Text, InfoKind.Name) & "</codec>")
                pWriter.WriteLine("            <durationinseconds>" & Duration & "</durationinseconds>")
                pWriter.WriteLine("            <height>" & MI.Get_(StreamKind.Visual, 0, "Height", InfoKind.Text, InfoKind.Name) & "</height>")
                pWriter.WriteLine("            <width>" & MI.Get_(StreamKind.Visual, 0, "Width", InfoKind.Text, InfoKind.Name) & "</width>")
                pWriter.WriteLine("         </video>")
                ' The stream count decides how many extra <audio> blocks follow the first.
                AudioStreams = GetInt(MI.Get_(StreamKind.Audio, 0, "StreamCount", InfoKind.Text, InfoKind.Name))
                AudioFirstCodec = MI.Get_(StreamKind.Audio, 0, "Format", InfoKind.Text, InfoKind.Name)
                Dim AudioFormatVersion = MI.Get_(StreamKind.Audio, 0, "Format_Version", InfoKind.Text, InfoKind.Name)
                Dim AudioFormatInfo = MI.Get_(StreamKind.Audio, 0, "Format/Info", InfoKind.Text, InfoKind.Name)
                AudioNextCodec = MI.Get_(StreamKind.Audio, 0, "Format_Commercial", InfoKind.Text, InfoKind.Name)
                ' The commercial format name is shortened to a compact label; unknown names are
                ' written unchanged.
                Select Case AudioNextCodec
                    Case "DTS-HD Master Audio"
                        AudioCodec = "DTS-HDMA"
                    Case "DTS-HD MA + DTS:X"
                        AudioCodec = "DTS:X"
                    Case "DTS"
                        AudioCodec = "DTS"
                    Case "Dolby TrueHD with Dolby Atmos"
                        AudioCodec = "Dolby Atmos (TrueHD)"
                    Case "Dolby TrueHD"
                        AudioCodec = "TrueHD"
                    Case "Dolby Digital Plus with Dolby Atmos"
                        AudioCodec = "Dolby Atmos (DDP)"
                    Case "Dolby Digital Plus"
                        AudioCodec = "DDP"
                    Case "Dolby Digital"
                        AudioCodec = "Dolby Digital"
                    Case Else
                        AudioCodec = AudioNextCodec
                End Select
                pWriter.WriteLine("         <audio>")
                pWriter.WriteLine("            <channels>" & MI.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name) & "</channels>")
                pWriter.WriteLine("            <codec>" & AudioCodec & "</codec>")
                pWriter.WriteLine("            <language>" & MI.Get_(StreamKind.Visual, 0, "language", InfoKind.Text, InfoKind.Name) & "</language>")
                pWriter.WriteLine("         </audio>")
                ' Streams 1 to count-1 each get an <audio> block of their own after the first,
                ' mapped with the same table.
                If AudioStreams > 1 Then
                    Audiochannels = "1." & Audiochannels.Trim
                    For i = 1 To AudioStreams - 1
                        AudioNextCodec = MI.Get_(StreamKind.Audio, i, "Format_Commercial", InfoKind.Text, InfoKind.Name)
                        Select Case AudioNextCodec
                            Case "DTS-HD Master Audio"
                                AudioCodec = "DTS-HDMA"
                            Case "DTS-HD MA + DTS:X"
                                AudioCodec = "DTS:X"
                            Case "DTS"
                                AudioCodec = "DTS"
                            Case "Dolby TrueHD with Dolby Atmos"
                                AudioCodec = "Dolby Atmos (TrueHD)"
                            Case "Dolby TrueHD"
                                AudioCodec = "TrueHD"
                            Case "Dolby Digital Plus with Dolby Atmos"
                                AudioCodec = "Dolby Atmos (DDP)"
                            Case "Dolby Digital Plus"
                                AudioCodec = "DDP"
                            Case "Dolby Digital"
                                AudioCodec = "Dolby Digital"
                            Case Else
                                AudioCodec = AudioNextCodec
                        End Select
                        pWriter.WriteLine("         <audio>")
                        pWriter.WriteLine("            <channels>" & MI.Get_(StreamKind.Audio, i, "Channel(s)", InfoKind.Text, InfoKind.Name) & "</channels>")
                        pWriter.WriteLine("            <codec>" & AudioCodec & "</codec>")
                        pWriter.WriteLine("            <language>" & MI.Get_(StreamKind.Visual, i, "language", InfoKind.Text, InfoKind.Name) & "</language>")
                        pWriter.WriteLine("         </audio>")
                    Next
                End If
                pWriter.WriteLine("       </streamdetails>")
                pWriter.WriteLine("    </fileinfo>")
            End Using
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Updates title, artist, album, year and genre in the existing file; tmdbid is updated only
    ''' when non-empty, so an existing id is not blanked.
    ''' </summary>
    Private Sub UpdateConcertNfoFile(pNFOName As String, pTitle As String, pArtist As String, pAlbum As String, ptmdbid As String, pYear As String, pGenre As String)

        Try
            If Not File.Exists(pNFOName) Then Exit Sub
        Catch ex As Exception
            XtraMessageBox.Show("Error finding NFO file: " & pNFOName & " - " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        UpdateNFONode(pNFOName, "title", pTitle)
        UpdateNFONode(pNFOName, "artist", pArtist)
        UpdateNFONode(pNFOName, "album", pAlbum)
        If GetString(ptmdbid) <> "" Then
            UpdateNFONode(pNFOName, "tmdbid", ptmdbid)
        End If

        UpdateNFONode(pNFOName, "year", pYear)
        UpdateNFONode(pNFOName, "genre", pGenre)

    End Sub

    ''' <summary>
    ''' Each call loads and saves the whole file. The first child element named pKey under
    ''' /musicvideo has its text replaced; when it is missing, Item returns Nothing, the assignment
    ''' throws, and the second block appends a new element instead.
    ''' </summary>
    Private Sub UpdateNFONode(pNFOfile As String, pKey As String, pValue As String)
        Try
            If File.Exists(pNFOfile) Then
                Dim NFOdoc = New XmlDocument()
                NFOdoc.Load(pNFOfile)
                NFOdoc.SelectSingleNode("/musicvideo").Item(pKey).InnerText = GetString(pValue)
                NFOdoc.Save(pNFOfile)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        ' A load or save failure here, such as a missing file, is swallowed and the node is left
        ' unchanged.
        Try
            Dim NFOdoc = New XmlDocument()
            NFOdoc.Load(pNFOfile)
            Dim NFOnode = NFOdoc.SelectSingleNode("/musicvideo")
            Dim NFOewNode = NFOdoc.CreateNode("element", pKey, "")
            NFOewNode.InnerText = GetString(pValue)
            NFOnode.AppendChild(NFOewNode)
            NFOdoc.Save(pNFOfile)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Prepares the values for ffmpeg: slashes are removed from the artist ("AC/DC" becomes
    ''' "ACDC"), "ELO" is expanded and a blank genre becomes "Music Video"; the title gets the same
    ''' "01.Intro" to "01. Intro" spacing as the NFO.
    ''' </summary>
    Private Sub TagVideoFile(pMusicFile As FileInfo, pTrack As String, pArtist As String, pAlbum As String, pGenre As String, pYear As String, pTMDBID As String)
        ' String.Replace removes every occurrence of the extension text, case-sensitively.
        Dim FileWithOutExt As String = pMusicFile.Name.Replace(pMusicFile.Extension, "")

        Dim songTitle = FileWithOutExt
        Dim filePath = pMusicFile.FullName

        pArtist = pArtist.Replace("/", "")

        If pArtist = "ELO" Then
            pArtist = "Electric Light Orchestra"
        End If

        If pGenre = "" Then
            pGenre = "Music Video"
        End If

        Try
            If songTitle.Substring(2, 1) = "." Then
                If songTitle.Substring(3, 1) <> " " Then
                    FileWithOutExt = songTitle.Substring(0, 3) & " " & songTitle.Substring(3)
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            TagVideoFileWithFFmpeg(filePath, pMusicFile.Name, pTrack, FileWithOutExt, pArtist, pAlbum, pGenre, pYear, pTMDBID)
            Application.DoEvents()
            ' Unlike the NFO writers, this raises NFOCreated with the video's full path.
            RaiseEvent NFOCreated(filePath)
            Application.DoEvents()
        Catch ex As Exception
            RaiseEvent NFOWarningMessage("Error writing: " & filePath & " file - " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Builds an ffmpeg command that copies all streams unchanged (-map 0 -c copy) into a temp file
    ''' with new track, title, artist, album, genre and year metadata.
    ''' </summary>
    Private Sub TagVideoFileWithFFmpeg(pInpuFilePath As String, pVideoFileName As String, pTrack As String, pSongTitle As String, pArtist As String, pAlbum As String, pGenre As String, pYear As String, pTMDBID As String)
        ' The string starts with " track=" because the command text supplies the first
        ' "-metadata"; the track value is the only one left unquoted.
        Dim sMetaData = " track=" & GetSafeMetaDataValue(pTrack) &
            " -metadata title=""" & GetSafeMetaDataValue(pSongTitle) & """" &
            " -metadata artist=""" & GetSafeMetaDataValue(pArtist) & """" &
            " -metadata album=""" & GetSafeMetaDataValue(pAlbum) & """" &
            " -metadata genre=""" & GetSafeMetaDataValue(pGenre) & """" &
            " -metadata year=""" & GetSafeMetaDataValue(pYear) & """"
        Try
            ' ffmpeg writes to a sibling "-temp" file, and the original is replaced only if
            ' that file appears, so a failed run leaves the original untouched. A leftover
            ' temp from an earlier run is removed first so it cannot be mistaken for new
            ' output.
            ' "-temp" goes before the extension, so ffmpeg can tell the container from the name.
            Dim outputfilename = Path.ChangeExtension(pInpuFilePath, Nothing) & "-temp" & Path.GetExtension(pInpuFilePath)
            If File.Exists(outputfilename) Then
                File.Delete(outputfilename)
            End If

            Dim args = "-i """ & pInpuFilePath & """ -map 0 -c copy -metadata " & sMetaData & " """ & outputfilename & """"
            ' Success is judged only by whether the temp file exists once this call returns.
            _BGWorker.RunExeInBackGround("ffmpeg.exe", args)
            Application.DoEvents()

            If File.Exists(outputfilename) Then
                If File.Exists(pInpuFilePath) Then
                    File.Delete(pInpuFilePath)
                End If
                Application.DoEvents()
                ' The temp file takes the original name, so the tagged copy replaces the input.
                File.Move(outputfilename, pInpuFilePath)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in ffmpeg tagging: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Double quotes become single quotes so a value cannot end its quoted argument, and trailing
    ''' backslashes are removed so none sits before the closing quote: 12" Mix\ becomes 12' Mix.
    ''' </summary>
    Private Function GetSafeMetaDataValue(pValue As String) As String
        If pValue Is Nothing Then Return ""
        Return pValue.Replace("""", "'").TrimEnd("\"c)
    End Function

    ''' <summary>
    ''' Reads concert.nfo line by line. The first pass puts artist, album, year and the first genre
    ''' into pUserWritableTag; the second returns the other tags for display, with each actor block
    ''' as one Performer entry. Index 0, the XML declaration, is never read. Any exception returns
    ''' Nothing instead of a list.
    ''' </summary>
    Public Function GetTagsFromConcertNFO(pFileName As String, ByRef pUserWritableTag As List(Of clsNFOtag)) As List(Of clsListBoxTMDBdata)
        Dim tagName As String
        Dim tagValue As String
        Dim genreValuesDone As Boolean = False
        Dim tag As String
        Dim rList As New List(Of clsListBoxTMDBdata)
        Dim count As Integer = 1
        Dim tagAttribute As String
        Dim Performer As Boolean

        Try
            If File.Exists(pFileName) Then
                Dim NFO = File.ReadAllLines(pFileName, Encoding.UTF8)

                count = 1
                For count = 1 To NFO.Count - 1
                    tagName = GetTag1(NFO(count), "<", ">")
                    Select Case tagName
                        Case "artist", "album", "year"
                            pUserWritableTag.Add(New clsNFOtag With {.TagName = tagName, .TagValue = GetTagValue1(NFO(count), tagName)})
                        Case "genre"
                            ' Only the first genre line is taken; later genre lines are left out
                            ' of both lists.
                            If genreValuesDone = False Then
                                pUserWritableTag.Add(New clsNFOtag With {.TagName = "genre", .TagValue = GetTagValue1(NFO(count), "genre")})
                                genreValuesDone = True
                            End If
                    End Select
                Next

                count = 1
                For count = 1 To NFO.Count - 1
                    tagAttribute = ""
                    Performer = False

                    tagName = GetTag1(NFO(count), "<", ">")
                    ' Index 1 is the opening root tag and is left out.
                    If count > 1 Then
                        ' A line that is only an opening tag, such as "<fileinfo>", marks a
                        ' container and is skipped; "<actor>" is the exception and is handled
                        ' below.
                        If NFO(count).Trim = "<" & tagName & ">" Then
                            If tagName <> "actor" Then
                                Performer = True
                            End If
                        End If

                        If NFO(count).Trim = "</" & tagName & ">" Then
                        End If

                        Dim tempTag = ""
                        ' A tag holding "=", such as a x="1", is reduced to its name "a", and the
                        ' whole tag text is kept to read the value below.
                        If CheckIfTagHasAttribute(tagName, tempTag, tagAttribute) Then
                            tagName = tempTag
                        End If

                        ' Closing tags ("/name") and lines without a tag are skipped.
                        If tagName <> "" And Not tagName.StartsWith("/") And Not Performer Then
                            Select Case tagName
                                Case "artist", "album", "year", "genre"
                                    'do nothing
                                Case "actor"
                                    ' The next three lines are consumed by moving the loop index.
                                    ' "<actor>", "<name>A</name>", "<role>B</role>",
                                    ' "<thumb>u</thumb>" give Performer A with role B and thumb u.
                                    ' When the third line is "</actor>", no third pair is set.
                                    ' Reading past the last line throws and the whole call returns
                                    ' Nothing.
                                    Dim t As New clsListBoxTMDBdata
                                    count += 1  ' <name>
                                    t.TagName = "Performer"
                                    t.TagValue = GetTagValue1(NFO(count), "name")
                                    count += 1 ' <role >Lead Guitar</role>
                                    t.TagName2 = GetTag1(NFO(count), "<", ">")
                                    t.TagValue2 = GetTagValue1(NFO(count), t.TagName2)
                                    Dim skip As Integer = 1
                                    count += 1 ' <thumb />
                                    tagName = GetTag1(NFO(count), "<", ">")
                                    If tagName <> "/actor" Then
                                        t.TagName3 = tagName
                                        t.TagValue3 = GetTagValue1(NFO(count), tagName)
                                    End If
                                    rList.Add(t)

                                Case Else
                                    ' For an attributed tag the full tag text becomes the opening
                                    ' tag to search for, e.g. <a x="1"> up to </a>.
                                    If tagAttribute <> "" Then
                                        tagValue = GetTagAttributedValue1(NFO(count), tagAttribute)
                                    Else
                                        tagValue = GetTagValue1(NFO(count), tagName)
                                    End If
                                    rList.Add(New clsListBoxTMDBdata With {.TagName = tagName, .TagValue = tagValue})
                            End Select
                        End If
                    End If
                Next
                count += 1
            End If

            Return rList
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Splits on "=" and takes the text before the first space of the first part, without "&lt;":
    ''' `&lt;a x="1"&gt;` gives name "a", and pAttribute receives the whole input. Input with no
    ''' space before its "=" makes Substring throw, and the result is False.
    ''' </summary>
    Private Function CheckIfTagHasAttribute(pInputTag As String, ByRef pTagName As String, ByRef pAttribute As String) As Boolean
        Try
            If pInputTag.Contains("=") Then
                Dim tagSplit = pInputTag.Split("=")
                Dim cnt = tagSplit.Count
                pTagName = tagSplit(0).Trim.Substring(0, tagSplit(0).Trim.IndexOf(" ")).Replace("<", "")
                pAttribute = pInputTag
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The pattern is greedy and returns the whole match lower-cased:
    ''' "&lt;Year&gt;1985&lt;/Year&gt;" gives "&lt;year&gt;1985&lt;/year&gt;", from the first "&lt;"
    ''' to the last "&gt;".
    ''' </summary>
    Private Function GetTag(pInputText As String) As String
        Dim r As New Regex("/<(.*)/>")
        Dim m As MatchCollection = Regex.Matches(pInputText, "<(.*)>")

        If m.Count > 0 Then
            Return m(0).ToString.ToLower
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Returns the whole match including both tags, e.g. "&lt;year&gt;1985&lt;/year&gt;". pTag goes
    ''' into the pattern unescaped, so regex characters in it keep their meaning.
    ''' </summary>
    Private Function GetTagValue(pInputText As String, pTag As String) As String
        Dim r As New Regex("<(.*)>")
        Dim tagStart As String = "<" & pTag & ">"
        Dim tagEnd As String = "</" & pTag & ">"

        Dim m As MatchCollection = Regex.Matches(pInputText, $"{tagStart}(.*){tagEnd}")

        If m.Count > 0 Then
            Return m(0).ToString
        Else
            Return ""
        End If

    End Function


    ''' <summary>
    ''' Declared without a return type, so it returns Object holding a String. The search is
    ''' case-insensitive: "    &lt;year&gt;1985&lt;/year&gt;" gives "year", "&lt;/actor&gt;" gives
    ''' "/actor", "&lt;thumb /&gt;" gives "thumb /", and a line without both markers gives "".
    ''' </summary>
    Public Function GetTag1(pInputText As String, starttext As String, endtext As String)

        ' Find the start and end of the text to extract
        Dim startIndex As Integer = pInputText.IndexOf(starttext, StringComparison.CurrentCultureIgnoreCase)

        If startIndex >= 0 Then
            ' Adjust the index to start right after the start tag
            startIndex += starttext.Length

            ' Find the end tag, starting the search after the start tag
            Dim endIndex As Integer = pInputText.IndexOf(endtext, startIndex, StringComparison.CurrentCultureIgnoreCase)

            If endIndex >= 0 Then
                ' Extract and return the text between the start and end tags
                Return pInputText.Substring(startIndex, endIndex - startIndex)
            End If
        End If

        Return ("")
    End Function


    ''' <summary>
    ''' Returns the decoded text between "&lt;tag&gt;" and the next "&lt;/tag&gt;":
    ''' "&lt;role&gt;Lead&lt;/role&gt;" gives "Lead"; a self-closed "&lt;thumb /&gt;" or a line
    ''' missing either tag gives "".
    ''' </summary>
    Private Function GetTagValue1(pInputText As String, pTag As String) As String
        Dim tagStart As String = "<" & pTag & ">"
        Dim tagEnd As String = "</" & pTag & ">"

        ' Find the start and end of the text to extract
        Dim startIndex As Integer = pInputText.IndexOf(tagStart, StringComparison.CurrentCultureIgnoreCase)

        If startIndex >= 0 Then
            ' Adjust the index to start right after the start tag
            startIndex += tagStart.Length

            ' Find the end tag, starting the search after the start tag
            Dim endIndex As Integer = pInputText.IndexOf(tagEnd, startIndex, StringComparison.CurrentCultureIgnoreCase)

            If endIndex >= 0 Then
                ' Extract and return the text between the start and end tags
                Return GetCleanXMLstring(pInputText.Substring(startIndex, endIndex - startIndex))
            End If
        End If

        Return ("")
    End Function

    ''' <summary>
    ''' pTag is the full attribute tag text; the closing tag name is taken from the line itself. For
    ''' `    &lt;a x="1"&gt;v&lt;/a&gt;` the split gives "a", so the text between `&lt;a x="1"&gt;`
    ''' and "&lt;/a&gt;" is returned, here "v". A line without "=" keeps "&lt;/" &amp; pTag &amp;
    ''' "&gt;" as the end marker.
    ''' </summary>
    Private Function GetTagAttributedValue1(pInputText As String, pTag As String) As String
        Dim tagStart As String = "<" & pTag & ">"
        Dim tagEnd As String = "</" & pTag & ">"
        Dim tagName As String = ""
        Dim tagAttribute = ""
        If CheckIfTagHasAttribute(pInputText, tagName, tagAttribute) Then
            tagEnd = "</" & tagName & ">"
        End If
        ' Find the start and end of the text to extract
        Dim startIndex As Integer = pInputText.IndexOf(tagStart, StringComparison.CurrentCultureIgnoreCase)

        If startIndex >= 0 Then
            ' Adjust the index to start right after the start tag
            startIndex += tagStart.Length

            ' Find the end tag, starting the search after the start tag
            Dim endIndex As Integer = pInputText.IndexOf(tagEnd, startIndex, StringComparison.CurrentCultureIgnoreCase)

            If endIndex >= 0 Then
                ' Extract and return the text between the start and end tags
                Return GetCleanXMLstring(pInputText.Substring(startIndex, endIndex - startIndex))
            End If
        End If

        Return ("")
    End Function
    ''' <summary>
    ''' Runs mkvpropedit.exe from the application folder with the given arguments, without a window,
    ''' and blocks until it exits. A failure to start, such as a missing executable, shows a message
    ''' box, and the NFO writing that called it goes on.
    ''' </summary>
    Private Sub RunMKVpropedit(pCommandLinee As String)
        Try
            ' Redirect the output stream of the child process.
            Dim infoMKV As New ProcessStartInfo(System.IO.Path.Combine(AppContext.BaseDirectory, "mkvpropedit.exe"), pCommandLinee)

            infoMKV.CreateNoWindow = True
            infoMKV.UseShellExecute = False
            infoMKV.RedirectStandardError = True
            infoMKV.RedirectStandardOutput = True


            'run mkvToolNix
            Using p As New Process()
                p.EnableRaisingEvents = True
                p.StartInfo = infoMKV
                p.Start()
                ' Standard output is read asynchronously so the child cannot stall on a full
                ' output pipe while WaitForExit blocks.
                p.BeginOutputReadLine()
                p.WaitForExit()
            End Using


        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: mkvpropedit.exe " & ex.Message)
        End Try
    End Sub
End Class
