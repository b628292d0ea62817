' Walks a folder tree and writes or checks CUE sheets for music videos, one concert per folder.
' StartProcessing visits the start folder and then every subfolder depth-first in name order,
' calling ProcessMusicDirectory on each. That method loads artist, concert, year and genre into
' the shared fields from the folder name and any NFO, and only continues when artist and concert
' are both present. ProcessFolderMediaFiles then chooses a mode. A folder with exactly one media
' file gets a single-file CUE built from that file's chapters, and a folder with several gets one
' FILE entry per file. The mode flags are set by the caller, and the cancel flag is checked
' between folders.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports DevExpress.Office.Utils
Imports DevExpress.Utils.DirectXPaint.Svg
Imports DevExpress.XtraEditors
Imports Hqub.MusicBrainz.API.Entities
Public Class clsCUEfiles

    Private mRootFolderName As String
    ''' <summary>
    ''' Full path of the last folder handed to ProcessFolderMediaFiles, so the caller can show
    ''' progress or report where a run stopped.
    ''' </summary>
    Private mLastFolderProcessed As String = ""
    ''' <summary>
    ''' Space-separated extension list used when building a multi-file CUE; matching is a
    ''' case-insensitive substring test against this string, not an exact token compare.
    ''' </summary>
    Private mFileMediaTypesToProcess As String
    ''' <summary>
    ''' Same form as the list above but also accepts .mka; used to decide whether a folder holds
    ''' media at all and how many candidates it has.
    ''' </summary>
    Private mFileMediaTypesToProcessForCues As String
    Private mShowDialogIfDataMissing As Boolean

    ' Flag for cancelling processing
    Private mCancelProcessing As Boolean  '= False

    'Event raised when a folder has been processed

    Public Event FolderProcessed(sender As Object, e As EventArgs)


    ''' <summary>
    ''' Sets the two extension lists and clears the flags; batch and CUE modes keep their field
    ''' defaults until the caller sets them.
    ''' </summary>
    Public Sub New()
        mFileMediaTypesToProcess = ".m2ts .mkv .vob .mp4 .avi .ts"
        mFileMediaTypesToProcessForCues = ".m2ts .mkv .mka .vob .mp4 .avi .ts"
        mShowDialogIfDataMissing = False
        mCancelProcessing = False

    End Sub

    ''' <summary>
    ''' Raised in checking-only mode with a one-line message naming the folder or file that failed a
    ''' check.
    ''' </summary>
    Public Event CheckResults(pResults As String)
    Public Event NFOCreated(pNFOfilename As String)
    Public Event NFOWarningMessage(pWarningMessage As String)


    ''' <summary>
    ''' Write-only switch; StartProcessing forces it to True for a tree run.
    ''' </summary>
    Public WriteOnly Property InBatchMode As Boolean
        Set(value As Boolean)
            mInBatchMode = value
        End Set
    End Property
    Private mInBatchMode As Boolean = False

    ''' <summary>
    ''' When True, nothing is written: chapter titles and minimum data are only checked and reported
    ''' through CheckResults.
    ''' </summary>
    Public WriteOnly Property CUECheckingOnlyMode As Boolean
        Set(value As Boolean)
            _CUECheckingOnlyMode = value
        End Set
    End Property
    Private _CUECheckingOnlyMode As Boolean = False

    ''' <summary>
    ''' When True, folders with several media files are skipped, and a lone file with at most one
    ''' chapter only has its existing CUE's frame values repaired.
    ''' </summary>
    Public WriteOnly Property CUEOnlyProcessMultipleChapteredMedia As Boolean
        Set(value As Boolean)
            _CUEOnlyProcessMultipleChapteredMedia = value
        End Set
    End Property
    Private _CUEOnlyProcessMultipleChapteredMedia As Boolean = False

    ''' <summary>
    ''' Artist and ConcertName trim on set, but ProcessMusicDirectory and the CUE builders overwrite
    ''' the backing fields directly, so values set here are replaced on the next folder.
    ''' </summary>
    Public Property Artist As String
        Get
            Return mArtist
        End Get
        Set(value As String)
            mArtist = value.Trim
        End Set
    End Property
    Private mArtist As String
    Public Property ConcertName As String
        Get
            Return mConcertName
        End Get
        Set(value As String)
            mConcertName = value.Trim
        End Set
    End Property
    Private mConcertName As String
    Public Property Year As String
        Get
            Return mYear
        End Get
        Set(value As String)
            mYear = value
        End Set
    End Property
    Private mYear As String

    Public Property Genre As String
        Get
            Return mGenre
        End Get
        Set(value As String)
            mGenre = value
        End Set
    End Property
    Private mGenre As String

    ''' <summary>
    ''' Setting True stops the walk after the current folder; StartProcessing resets it to False at
    ''' the start of each run.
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
    ''' <summary>
    ''' A missing start folder is reported in a message box and nothing else runs. Otherwise the
    ''' root is processed first, then each direct subfolder in name order. An exception in one
    ''' subtree is swallowed so the walk moves on to the next sibling.
    ''' </summary>
    Public Sub StartProcessing(pStartFolder As String,
                               pShowDialogIfDataMissing As Boolean)
        If Not Directory.Exists(pStartFolder) Then
            XtraMessageBox.Show("Start Folder does Not exist", "Stop",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        mShowDialogIfDataMissing = pShowDialogIfDataMissing
        mCancelProcessing = False
        mInBatchMode = True
        mRootFolderName = pStartFolder


        Dim lDir As New DirectoryInfo(pStartFolder)

        ProcessMusicDirectory(lDir)  ' Process current folder

        ' The hidden/system and $RECYCLE.BIN filter lives in ProcessDirectoryTree, so it applies
        ' from the second level down; these direct children are passed in without it.
        For Each lSubdir As DirectoryInfo In lDir.GetDirectories.OrderBy(Function(x) x.Name)
            If mCancelProcessing = True Then Exit Sub
            Try
                ProcessDirectoryTree(lSubdir)
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Recursive depth-first walk: the folder itself is handled before its children, and children
    ''' are visited in name order.
    ''' </summary>
    Private Sub ProcessDirectoryTree(pDirectory As DirectoryInfo)


        ProcessMusicDirectory(pDirectory)  ' Process current folder

        Try
            For Each lSubdir As DirectoryInfo In pDirectory.GetDirectories.OrderBy(Function(x) x.Name)
                If mCancelProcessing = True Then Exit For
                ' Skips any folder marked hidden or system, and the recycle bin by name, so their
                ' contents are never scanned.
                If (lSubdir.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 And lSubdir.Name <> "$RECYCLE.BIN" Then
                    Try
                        ProcessDirectoryTree(lSubdir)
                    Catch ex As Exception

                    End Try
                End If
                ' Pumps the message loop after each child so the UI stays responsive and a cancel
                ' click can reach mCancelProcessing.
                Application.DoEvents()
            Next
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Clears the four metadata fields first so values from the previous folder never leak into
    ''' this one. Nothing happens when the folder has no candidate media or the run was cancelled.
    ''' </summary>
    Public Sub ProcessMusicDirectory(pDirectory As DirectoryInfo, Optional pScrapingInBatchMode As Boolean = False)
        mArtist = ""
        mConcertName = ""
        mYear = ""
        mGenre = ""

        If DoesFolderContainMediaFilesForCues(pDirectory) _
            AndAlso (mCancelProcessing = False) Then
            Dim n As New clsMusicVideoNFOs
            ' Seeds artist, concert and year by parsing the folder name; these act as fallbacks
            ' for the NFO lookups below.
            GetArtistTitleAndYearFromFileFolderName(pDirectory.Name, mArtist, mConcertName, mYear, "")

            ' Each NFO lookup returns the tag value when found, otherwise the default passed in,
            ' so NFO data wins over the folder-name parse. Genre has no folder-name fallback and
            ' defaults to blank.
            mArtist = n.GetValueFromNFO(pDirectory, "artist", mArtist)
            mConcertName = n.GetValueFromNFO(pDirectory, "album", mConcertName)
            mYear = n.GetValueFromNFO(pDirectory, "year", mYear)
            mGenre = n.GetValueFromNFO(pDirectory, "genre", "")

            ' Both artist and concert must be non-blank, because they fill the CUE's PERFORMER and
            ' TITLE header lines.
            If IfMinimumDataIsOk(mArtist, mConcertName) Then

                ProcessFolderMediaFiles(pDirectory)

            Else
                If _CUECheckingOnlyMode Then
                    RaiseEvent CheckResults("Minimum Data not found: " & pDirectory.FullName)
                End If
            End If

        End If
    End Sub
    Private Function IfMinimumDataIsOk(pArtistName As String, pConcertName As String) As Boolean
        If pArtistName.Trim = "" Or pConcertName.Trim = "" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Records the folder, then branches on the number of candidate files. Exactly one file goes to
    ''' chapter-based processing; zero or several go to the per-file CUE unless only multi-chaptered
    ''' media is wanted. FolderProcessed is raised in both write paths.
    ''' </summary>
    Private Sub ProcessFolderMediaFiles(pDirectory As DirectoryInfo)
        mLastFolderProcessed = pDirectory.FullName

        ' The count uses the .mka-inclusive list, so a folder with one .mka and one .mkv counts as
        ' two files and takes the multi-file branch.
        If GetNumberOfMediaFilesForCues(pDirectory) = 1 Then ' Only one multi-chaptered file in folder right now
            For Each lFile As FileInfo In pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name)
                ' The empty-extension guard is needed because an empty string is contained in any
                ' string, so extensionless files would otherwise match. The first match in natural
                ' order is the lone file counted above.
                If lFile.Extension <> "" AndAlso mFileMediaTypesToProcessForCues.Contains(lFile.Extension, StringComparison.CurrentCultureIgnoreCase) Then
                    ProcessCUEFileCreation(lFile, pDirectory)
                    Application.DoEvents()
                    RaiseEvent FolderProcessed(Me, Nothing)
                    Exit Sub
                End If
            Next
        Else
            ' No event is raised when this branch is skipped, so listeners only hear about folders
            ' that were actually handled.
            If _CUEOnlyProcessMultipleChapteredMedia = False Then
                CreateCUEforAllMediaFilesInFolder(pDirectory)

                RaiseEvent FolderProcessed(Me, Nothing)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns on the first match; the list is the one without .mka.
    ''' </summary>
    Private Function DoesFolderContainMediaFiles(pDirectory As DirectoryInfo) As Boolean
        For Each lFile As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
            If mFileMediaTypesToProcess.Contains(lFile.Extension, StringComparison.CurrentCultureIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Same scan as above but with the .mka-inclusive list and the empty-extension guard;
    ''' ProcessMusicDirectory uses it as its entry test.
    ''' </summary>
    Private Function DoesFolderContainMediaFilesForCues(pDirectory As DirectoryInfo) As Boolean
        For Each lFile As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
            If lFile.Extension <> "" AndAlso mFileMediaTypesToProcessForCues.Contains(lFile.Extension, StringComparison.CurrentCultureIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Function GetNumberOfMediaFiles(pDirectory As DirectoryInfo) As Integer
        Dim lCount As Integer = 0
        For Each lFile As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
            If mFileMediaTypesToProcess.Contains(lFile.Extension, StringComparison.CurrentCultureIgnoreCase) Then
                lCount += 1
            End If
        Next
        Return lCount
    End Function
    ''' <summary>
    ''' Counts every file whose extension is in the .mka-inclusive list; ProcessFolderMediaFiles
    ''' only cares whether the result is exactly 1.
    ''' </summary>
    Private Function GetNumberOfMediaFilesForCues(pDirectory As DirectoryInfo) As Integer
        Dim lCount As Integer = 0
        For Each lFile As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
            If lFile.Extension <> "" AndAlso mFileMediaTypesToProcessForCues.Contains(lFile.Extension, StringComparison.CurrentCultureIgnoreCase) Then
                lCount += 1
            End If
        Next
        Return lCount
    End Function
    ''' <summary>
    ''' Returns a name only when exactly one .cue exists; zero or several give "", so callers never
    ''' pick between competing sheets.
    ''' </summary>
    Private Function GetCUEFileNameIfOneExists(pDirectory As DirectoryInfo) As String
        Dim lCount As Integer = 0
        Dim lFileName As String = ""
        For Each lFile As FileInfo In pDirectory.GetFiles("*.cue").OrderBy(Function(x) x.Name)
            lCount += 1
            lFileName = lFile.Name
        Next
        If lCount = 1 Then
            Return lFileName
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Chooses how to read chapters by extension. MP4 chapters come from clsMP4ChapterProcessor,
    ''' and every other type is counted through GetNumberOfChapters and read later with MediaInfo.
    ''' With more than one chapter the file is either checked or turned into a single-file CUE.
    ''' Otherwise the folder falls back to the multi-file CUE, or, in multi-chaptered-only mode, to
    ''' repairing an existing CUE.
    ''' </summary>
    Private Sub ProcessCUEFileCreation(pMusicFile As FileInfo, pDirectory As DirectoryInfo)
        Dim lChapterList As List(Of clsChapter)
        Dim lCUEFileName As String

        If pMusicFile.Extension.Equals(".mp4", StringComparison.OrdinalIgnoreCase) Then
            Dim lChapMP4 As New clsMP4ChapterProcessor
            lChapterList = lChapMP4.GetChapterListFromMP4File(pMusicFile.FullName)
            ' A single chapter would give a one-track CUE, so one chapter or none is treated like
            ' a plain file.
            If lChapterList.Count > 1 Then
                'Only make CUE files if there's more than one chapter
                If _CUECheckingOnlyMode Then
                    CheckIfMP4ChaptersHaveTitles(lChapterList, pMusicFile)
                Else
                    CreateCUEfromChaptersInMP4File(pMusicFile, lChapterList)
                End If
            Else
                ' In this mode no new CUE is written for an unchaptered file; only a lone existing
                ' sheet gets its frame field repaired.
                If _CUEOnlyProcessMultipleChapteredMedia Then
                    lCUEFileName = GetCUEFileNameIfOneExists(pDirectory)
                    If lCUEFileName <> "" Then
                        FixCueFileWhenFramesStoredAsMilliseconds(pDirectory.FullName, lCUEFileName)
                    End If
                Else
                    CreateCUEforAllMediaFilesInFolder(pDirectory)
                End If

            End If
        Else
            ' The non-MP4 path reuses the same decision tree, but chapter titles are read later
            ' through MediaInfo instead of from a chapter list.
            If GetNumberOfChapters(pMusicFile.FullName) > 1 Then
                'Only make CUE files if there's more than one chapter
                If _CUECheckingOnlyMode Then
                    CheckIfChaptersHaveTitles(pMusicFile)
                Else
                    CreateCUEfromChaptersInAFile(pMusicFile)
                End If
            Else
                If _CUEOnlyProcessMultipleChapteredMedia Then
                    lCUEFileName = GetCUEFileNameIfOneExists(pDirectory)
                    If lCUEFileName <> "" Then
                        FixCueFileWhenFramesStoredAsMilliseconds(pDirectory.FullName, lCUEFileName)
                    End If
                Else
                    CreateCUEforAllMediaFilesInFolder(pDirectory)
                End If

            End If

        End If


    End Sub
    ''' <summary>
    ''' Repairs CUE sheets whose INDEX 01 lines hold milliseconds in the frames field. Every line is
    ''' read and kept in memory, and the file is rewritten only when at least one line changed. The
    ''' original is then kept beside it with an "_Old" suffix. Errors are shown in a message box.
    ''' </summary>
    Function FixCueFileWhenFramesStoredAsMilliseconds(pFolderName As String, pCueFileName As String)
        Try
            Dim lCueFileContents As New List(Of String)


            Dim lCueFileNameWithPath As String = Path.Combine(pFolderName, pCueFileName)
            Dim lFileRead As Boolean = False
            Dim lFileWithoutReplacement As String
            Using sr As StreamReader = New StreamReader(lCueFileNameWithPath, Encoding.UTF8)
                Do While sr.Peek() >= 0
                    lFileWithoutReplacement = sr.ReadLine().Trim
                    ' Lines are trimmed on read, so the rewritten file keeps unchanged lines
                    ' without their original indentation.
                    If lFileWithoutReplacement.StartsWith("INDEX 01") Then  ' Fix wrong # of frames
                        Dim lTimeParts As String() = lFileWithoutReplacement.Replace("INDEX 01", "").Trim.Split(":")
                        ' A valid frames field has two digits (00 to 74), so a three-digit third
                        ' part is taken as milliseconds.
                        If lTimeParts.Count = 3 AndAlso lTimeParts(2).Length = 3 Then ' three is wrong number
                            lFileRead = True

                            ' CUE frames run at 75 per second, so each frame is 1000/75 ≈ 13.333
                            ' ms. For example 480 ms / 13.333 = 36 frames, and 999 ms gives 74.9,
                            ' which rounds to 75 and is capped at 74.
                            Dim lMills As Integer = Math.Min(74, Math.Round(GetInt(lTimeParts(2)) / 13.3333333, 0, MidpointRounding.AwayFromZero))


                            ' Rebuilds the line with five-space indentation and the frames padded
                            ' to two digits, e.g. "INDEX 01 03:25:480" becomes "     INDEX 01
                            ' 03:25:36".
                            lFileWithoutReplacement = "     INDEX 01 " + lTimeParts(0) + ":" + lTimeParts(1) + ":" + lMills.ToString.PadLeft(2, "0") _
                                                                .Substring(0, 2)
                        End If
                    End If
                    lCueFileContents.Add(lFileWithoutReplacement)

                Loop
            End Using
            ' Moving to "_Old" with overwrite means only the most recent backup survives repeated
            ' runs.
            If lFileRead Then  ' write out edited file
                If File.Exists(lCueFileNameWithPath) Then
                    FileIO.FileSystem.MoveFile(lCueFileNameWithPath, lCueFileNameWithPath + "_Old", True)
                End If

                Using writer As StreamWriter = File.AppendText(lCueFileNameWithPath)
                    If File.Exists(lCueFileNameWithPath) Then
                        For Each Line In lCueFileContents
                            writer.WriteLine(Line)
                        Next
                    End If

                End Using

            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in FixCueFileWhenFramesStoredAsMilliseconds: " + ex.Message)
        End Try


    End Function
    ''' <summary>
    ''' Counts chapters whose name is blank or contains "chapter" in any case. One such generic
    ''' chapter is tolerated, and a report is raised only when there are two or more.
    ''' </summary>
    Public Sub CheckIfMP4ChaptersHaveTitles(pChapters As List(Of clsChapter), pMusicFile As FileInfo)
        Try
            Dim lNumberOfBlankOrChapterNames As Integer = 0
            For Each lChapter As clsChapter In pChapters
                If lChapter.ChapterName.Trim = "" Then
                    lNumberOfBlankOrChapterNames += 1
                Else
                    If lChapter.ChapterName.Contains("chapter", StringComparison.CurrentCultureIgnoreCase) Then
                        lNumberOfBlankOrChapterNames += 1
                    End If
                End If
            Next

            If lNumberOfBlankOrChapterNames > 1 Then
                RaiseEvent CheckResults("Not all chapters are named after songs: " & pMusicFile.FullName)
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error in CheckIfMP4ChaptersHaveTitles: " + ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Checks the same rule as the MP4 version, but reads titles straight from the file's MediaInfo
    ''' menu stream.
    ''' </summary>
    Public Sub CheckIfChaptersHaveTitles(pMusicFile As FileInfo)
        Dim lNumberOfBlankOrChapterNames As Integer = 0
        Try
            Using lMIaudio As New MediaInfo(pMusicFile.FullName)
                ' Chapters_Pos_Begin and Chapters_Pos_End give the field index range of the
                ' chapter entries in the first menu stream; the end is exclusive, hence the loop
                ' to lEnd - 1.
                Dim lStart As Integer = lMIaudio.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name)
                Dim lEnd As Integer = lMIaudio.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name)
                For lIndex As Integer = lStart To lEnd - 1
                    Dim lTitle As String = lMIaudio.Get_(StreamKind.Menu, 0, lIndex, InfoKind.Text).ToString
                    lTitle = StripLanguagePrefix(lTitle).Trim
                    If lTitle.Length = 0 Then
                        lNumberOfBlankOrChapterNames += 1
                    Else
                        If lTitle.ToLower.Contains("chapter", StringComparison.CurrentCultureIgnoreCase) Then
                            lNumberOfBlankOrChapterNames += 1
                        End If
                    End If
                Next

            End Using
            If lNumberOfBlankOrChapterNames > 1 Then
                RaiseEvent CheckResults("Not all chapters are named after songs: " & pMusicFile.FullName)
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error in CheckIfMP4ChaptersHaveTitles: " + ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a multi-file CUE named after the folder, with one FILE/TRACK pair per media file in
    ''' natural name order. Each track starts at 00:00:00 because each track is a whole file. Either
    ''' mode flag makes this a no-op.
    ''' </summary>
    Private Sub CreateCUEforAllMediaFilesInFolder(pDirectory As DirectoryInfo)
        If _CUECheckingOnlyMode Then Exit Sub
        If _CUEOnlyProcessMultipleChapteredMedia Then Exit Sub
        Dim lTitle As String
        Dim lLeadPerformer As String = ""
        Dim lIndex As Integer
        Dim lAlbum As String = ""
        Dim lCUEfile = Path.Combine(pDirectory.FullName, (pDirectory.Name + ".cue"))
        Try
            lIndex = 1
            ' Natural ordering keeps "2" before "10", so track numbers follow the files' numbering
            ' rather than plain text order.
            For Each lFile As FileInfo In pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name)
                If lFile.Extension.Trim <> "" AndAlso mFileMediaTypesToProcess.Contains(lFile.Extension.Trim.ToLower, StringComparison.CurrentCultureIgnoreCase) Then
                    Application.DoEvents()
                    ' The track title starts as the file name without extension and without
                    ' leading track numbers.
                    lTitle = RemoveLeadingNumbers(lFile.Name.Replace(lFile.Extension, ""))
                    lLeadPerformer = ""
                    lAlbum = ""
                    GetArtistAndTitleFromFileFolderName(lTitle, lLeadPerformer, lAlbum)
                    ' When the name splits into both a performer and a title, they are used per
                    ' track; otherwise the folder's artist is the performer and the whole cleaned
                    ' name is the title.
                    If lLeadPerformer <> "" And lAlbum <> "" Then
                        lTitle = lAlbum
                    Else
                        lLeadPerformer = mArtist
                    End If

                    ' The header call deletes any existing sheet of the same name, so it must run
                    ' before the first track is appended; later tracks only append.
                    If lIndex = 1 Then
                        WriteHeaderToCUEFile(lCUEfile, Genre, Year, mArtist, mConcertName, "")
                        WriteTrackToCUEFile(lCUEfile, lFile.Name, "1", lTitle, lLeadPerformer, lIndex)

                    Else
                        WriteTrackToCUEFile(lCUEfile, lFile.Name, lIndex.ToString, lTitle, lLeadPerformer, lIndex)
                    End If
                    lIndex += 1

                End If
            Next

        Catch ex As Exception
            XtraMessageBox.Show("Error in CreateCUEforAllMediaFilesInFolder: " + lCUEfile + vbNewLine _
                                + ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Starts a new multi-file sheet: any existing file is deleted, then the disc-level lines are
    ''' appended to a fresh file. Genre and comment are always written, quoted even when empty, and
    ''' the REM DATE line appears only when a year is set.
    ''' </summary>
    Private Sub WriteHeaderToCUEFile(pCUEFileName As String, pGenre As String, pYear As String, pArtist As String, pAlbum As String, pComment As String)
        Try
            If File.Exists(pCUEFileName) Then
                File.Delete(pCUEFileName)
            End If

            Using writer As StreamWriter = File.AppendText(pCUEFileName)
                If File.Exists(pCUEFileName) Then
                    writer.WriteLine("REM GENRE " + AddQuotes(pGenre))
                    If pYear.Trim <> "" Then
                        writer.WriteLine("REM DATE " + pYear)
                    End If
                    writer.WriteLine("REM COMMENT " + AddQuotes(pComment))
                    writer.WriteLine("PERFORMER " + AddQuotes(pArtist))
                    writer.WriteLine("TITLE " + AddQuotes(pAlbum))
                End If
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteHeaderToCUEFile: " + pCUEFileName + vbNewLine _
                                    + "" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one track that points at its own media file; pTrackNo is left-padded to two digits,
    ''' so "7" becomes "07".
    ''' </summary>
    Private Sub WriteTrackToCUEFile(pCUEFileName As String, pFileName As String, pTrackNo As String, pTitle As String, pArtist As String, pIndex As String)
        Try
            Using writer As StreamWriter = File.AppendText(pCUEFileName)
                If File.Exists(pCUEFileName) Then
                    writer.WriteLine("FILE " + AddQuotes(pFileName) + " WAVE")
                    writer.WriteLine("  TRACK " + pTrackNo.PadLeft(2, "0") + " AUDIO")
                    writer.WriteLine("    TITLE " + AddQuotes(pTitle))
                    writer.WriteLine("    PERFORMER " + AddQuotes(pArtist))
                    ' Each file is its own track, so the index always starts at the beginning of
                    ' that file.
                    writer.WriteLine("    INDEX 01 00:00:00")
                End If

            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteTrackToCUEFile: " + pCUEFileName + vbNewLine _
                                    + "" + ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Reloads folder data like ProcessMusicDirectory, then builds the CUE from chapters. Any error
    ''' here is reported in a message.
    ''' </summary>
    Public Sub CreateCUEfromChaptersInMediaFile(pMediaFile As FileInfo)
        Try
            ' Genre is not cleared here, but the NFO lookup below always reassigns it, defaulting
            ' to blank.
            mArtist = ""
            mConcertName = ""
            mYear = ""
            GetArtistTitleAndYearFromFileFolderName(pMediaFile.Directory.Name, mArtist, mConcertName, mYear, "")
            Dim n As New clsMusicVideoNFOs
            mArtist = n.GetValueFromNFO(pMediaFile.Directory, "artist", mArtist)
            mConcertName = n.GetValueFromNFO(pMediaFile.Directory, "album", mConcertName)
            mYear = n.GetValueFromNFO(pMediaFile.Directory, "year", mYear)
            mGenre = n.GetValueFromNFO(pMediaFile.Directory, "genre", "")

            CreateCUEfromChaptersInAFile(pMediaFile)
        Catch ex As Exception
            XtraMessageBox.Show("Error in CreateCUEfromChaptersInMediaFile: " + ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a single-file CUE from the chapters MediaInfo reports in the first menu stream. It
    ''' writes to the folder's lone existing .cue if there is one, otherwise to "&lt;folder
    ''' name&gt;.cue". Returns False in checking-only mode, when the chapter range cannot be read,
    ''' or on any error, and True after all chapters are written.
    ''' </summary>
    Private Function CreateCUEfromChaptersInAFile(pMediaFile As FileInfo) As Boolean
        Dim lCueFileName = Path.Combine(pMediaFile.Directory.FullName, (pMediaFile.Directory.Name + ".cue"))
        ' Reusing the lone existing sheet's name means the header step replaces that sheet, or
        ' moves it to "_Old" in multi-chaptered-only mode, rather than leaving two sheets side by
        ' side.
        Dim lExistingCUEFileName As String = GetCUEFileNameIfOneExists(pMediaFile.Directory)
        If lExistingCUEFileName <> "" Then
            lCueFileName = Path.Combine(pMediaFile.Directory.FullName, lExistingCUEFileName)
        End If
        If _CUECheckingOnlyMode Then Return False

        Try
            Dim lChapterName As String
            Dim lArtist As String = ""
            Dim lTitle As String = ""
            Dim lSongTitle As String = ""
            Dim pStartTime As Integer

            Using lMIaudio As New MediaInfo(pMediaFile.FullName)
                Dim lStart As Integer
                Dim lEnd As Integer
                Try
                    ' The Get_ results are converted to Integer; an empty or non-numeric value
                    ' throws, which is reported as a file without chapters.
                    lStart = lMIaudio.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name)
                    lEnd = lMIaudio.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name)
                Catch ex As Exception
                    XtraMessageBox.Show("Unable to make a CUE file. No Chapters in file")
                    Return False
                End Try

                ' pStartTime is the 1-based track counter, advanced once per chapter and used both
                ' for the TRACK number and for the placeholder title of unnamed chapters.
                pStartTime = 1
                For lIndex As Integer = lStart To lEnd - 1
                    lChapterName = lMIaudio.Get_(StreamKind.Menu, 0, lIndex, InfoKind.Text).ToString
                    lChapterName = StripLanguagePrefix(lChapterName).Trim
                    ' An unnamed chapter becomes "Chapter<n>" with the folder artist, e.g. the
                    ' third unnamed entry gets "Chapter3".
                    If lChapterName.Length = 0 Then
                        lTitle = "Chapter" + pStartTime.ToString
                        lArtist = mArtist
                    Else
                        lChapterName = RemoveLeadingNumbers(lChapterName)
                        lTitle = lChapterName
                        lArtist = ""
                        lSongTitle = ""
                        GetArtistAndTitleFromFileFolderName(lTitle, lArtist, lSongTitle)
                        If lArtist <> "" And lSongTitle <> "" Then
                            lTitle = lSongTitle
                        Else
                            lArtist = mArtist
                        End If
                    End If
                    ' The menu entry's field name holds its start time, for example
                    ' "00:03:25.480", which is converted to the CUE MM:SS:FF form.
                    Dim lStartTime As String = lMIaudio.Get_(StreamKind.Menu, 0, lIndex, InfoKind.Name).ToString
                    lStartTime = GetCUEformatedTime(lStartTime)

                    ' The header, which also replaces any existing sheet, is written only with the
                    ' first chapter, so the tracks that follow are appended beneath it.
                    If lIndex = lStart Then
                        WriteHeaderToSingleFileCUEFile(lCueFileName, pMediaFile.Name, mGenre, mYear, mArtist, mConcertName, "")
                        WriteTrackToSingleFileCUEFile(lCueFileName, lStartTime, pStartTime, lTitle, lArtist, pStartTime)

                    Else
                        WriteTrackToSingleFileCUEFile(lCueFileName, lStartTime, pStartTime.ToString, lTitle, lArtist, pStartTime)

                    End If

                    pStartTime += 1

                Next


            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in CreateCUEfromChaptersInAFile:  " + ex.Message)
            Return False
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Turns "H:M:S" or "H:M:S.mmm" into the CUE time string. For example "00:03:25.480" gives a
    ''' TimeSpan of 3 min 25 s 480 ms, which ConvertStartTimeToCUETimeString renders as "03:25:36".
    ''' </summary>
    Friend Function GetCUEformatedTime(pTimeString As String) As String
        Try
            Dim lTimeParts = pTimeString.Split(":")
            If UBound(lTimeParts) = 2 Then
                Dim lHour As String = lTimeParts(0)
                Dim lMinutes As String = lTimeParts(1)
                Dim lSecondsParts As String() = lTimeParts(2).Split(".")
                Dim lSeconds, lMilliSeconds
                If lSecondsParts.Count = 2 Then
                    lSeconds = lSecondsParts(0)
                    lMilliSeconds = lSecondsParts(1)
                Else
                    lSeconds = lTimeParts(2)
                    lMilliSeconds = "0"
                End If

                ' The fraction after the dot is passed as whole milliseconds, so input is expected
                ' to carry three fractional digits.
                Dim lChapterStartTime As New TimeSpan(0, CInt(lHour), CInt(lMinutes), CInt(lSeconds), CInt(lMilliSeconds))
                Return ConvertStartTimeToCUETimeString(lChapterStartTime)

            Else

            End If

        Catch ex As Exception
            Return -1
        End Try


    End Function
    ''' <summary>
    ''' Writes a single-file CUE from an already-read MP4 chapter list. The target is always
    ''' "&lt;folder name&gt;.cue", deleted up front, and folder metadata is reloaded the same way as
    ''' in ProcessMusicDirectory. Every track uses the folder artist and the chapter name as its
    ''' title. Returns True when all chapters were written.
    ''' </summary>
    Public Function CreateCUEfromChaptersInMP4File(pMediaFile As FileInfo, pChapterList As List(Of clsChapter)) As Boolean
        Dim lTrack = 1
        Dim lCueFileName = Path.Combine(pMediaFile.Directory.FullName, (pMediaFile.Directory.Name + ".cue"))


        If File.Exists(lCueFileName) Then
            File.Delete(lCueFileName)
        End If


        mArtist = ""
        mConcertName = ""
        mYear = ""
        GetArtistTitleAndYearFromFileFolderName(pMediaFile.Directory.Name, mArtist, mConcertName, mYear, "")
        Dim n As New clsMusicVideoNFOs
        mArtist = n.GetValueFromNFO(pMediaFile.Directory, "artist", mArtist)
        mConcertName = n.GetValueFromNFO(pMediaFile.Directory, "album", mConcertName)
        mYear = n.GetValueFromNFO(pMediaFile.Directory, "year", mYear)
        mGenre = n.GetValueFromNFO(pMediaFile.Directory, "genre", "")
        Try
            ' The header goes out with the first chapter only; track numbers follow list order
            ' starting at 1.
            For Each lChapter As clsChapter In pChapterList
                If lTrack = 1 Then
                    WriteHeaderToSingleFileCUEFile(lCueFileName, pMediaFile.Name, mGenre, mYear, mArtist, mConcertName, "")
                    WriteTrackToSingleFileCUEFile(lCueFileName, GetCUEformatedTime(lChapter.StartTime),
                                                  "1", lChapter.ChapterName, mArtist, lTrack)

                Else
                    WriteTrackToSingleFileCUEFile(lCueFileName, GetCUEformatedTime(lChapter.StartTime),
                                                  lTrack.ToString, lChapter.ChapterName, mArtist, lTrack)


                End If
                lTrack += 1


            Next
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error in CreateCUEfromChaptersInMP4File: " + ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Starts a single-file sheet. In multi-chaptered-only mode an existing sheet is kept as
    ''' "_Old", overwriting any earlier backup; otherwise it is deleted. The header ends with one
    ''' FILE line because every track indexes into the same media file.
    ''' </summary>
    Private Sub WriteHeaderToSingleFileCUEFile(pCUEFileName As String, pMediaFileName As String,
                                               pGenre As String, pYear As String,
                                               pArtist As String, pAlbum As String, pComment As String)


        Try
            If File.Exists(pCUEFileName) Then

                If _CUEOnlyProcessMultipleChapteredMedia Then
                    FileIO.FileSystem.MoveFile(pCUEFileName, pCUEFileName + "_Old", True)
                Else
                    File.Delete(pCUEFileName)
                End If

            End If

            Using writer As StreamWriter = File.AppendText(pCUEFileName)
                If File.Exists(pCUEFileName) Then
                    writer.WriteLine("REM GENRE " + AddQuotes(pGenre))
                    ' The year passes through GetString before the blank test, and the REM DATE
                    ' line is written only when the result is non-blank.
                    If GetString(pYear).Trim <> "" Then
                        writer.WriteLine("REM DATE " + pYear)
                    End If
                    writer.WriteLine("REM COMMENT " + AddQuotes(pComment))
                    writer.WriteLine("PERFORMER " + AddQuotes(pArtist))
                    writer.WriteLine("TITLE " + AddQuotes(pAlbum))
                    writer.WriteLine("FILE " + AddQuotes(pMediaFileName) + " WAVE")
                End If
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteHeaderToSingleFileCUEFile: " + pCUEFileName + vbNewLine _
                                    + "" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one track under the header's FILE line; there is no FILE line per track here, and
    ''' the index is the chapter's start time.
    ''' </summary>
    Private Sub WriteTrackToSingleFileCUEFile(pCUEFileName As String, pStartTime As String, pTrackNo As String, pTitle As String, pArtist As String, pIndex As String)

        Try
            Using writer As StreamWriter = File.AppendText(pCUEFileName)
                If File.Exists(pCUEFileName) Then
                    writer.WriteLine("  TRACK " + pTrackNo.PadLeft(2, "0") + " AUDIO")
                    ' Leading numbers are stripped again at write time, so MP4 chapter names such
                    ' as numbered song titles end up clean as well.
                    writer.WriteLine("    TITLE " + AddQuotes(RemoveLeadingNumbers(pTitle)))
                    writer.WriteLine("    PERFORMER " + AddQuotes(pArtist))
                    writer.WriteLine("    INDEX 01 " + pStartTime)
                End If

            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteTrackToSingleFileCUEFile: " + pCUEFileName + vbNewLine _
                                    + "" + ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Wraps the value in double quotes as CUE fields expect; the value itself is not changed.
    ''' </summary>
    Private Function AddQuotes(pIn As String) As String
        Return ("""" + pIn + """")
    End Function
    ''' <summary>
    ''' Formats a start time as CUE MM:SS:FF with 75 frames per second, folding hours into minutes.
    ''' </summary>
    Private Function ConvertStartTimeToCUETimeString(pStartTime As TimeSpan) As String
        Dim lFrames As Integer
        ' Milliseconds plus the sub-millisecond part are scaled by 75/1000 and capped at 74. For
        ' example 480 ms × 0.075 = 36, and 999.6 ms gives 74.97, which rounds to 75 and is capped
        ' at 74.
        lFrames = Math.Min(74, Math.Round((pStartTime.Milliseconds + (pStartTime.Microseconds * 0.001)) * 0.075, 0, MidpointRounding.AwayFromZero))
        ' Under an hour, minutes and seconds are zero-padded, e.g. 3 min 25 s 480 ms gives
        ' "03:25:36".
        If pStartTime.Hours < 1 Then
            Return (pStartTime.Minutes.ToString.PadLeft(2, "0") + ":" + pStartTime.Seconds.ToString.PadLeft(2, "0") + ":" _
                    + lFrames.ToString.PadLeft(2, "0").Substring(0, 2)) ' Padding to make sure '2 digits'
        Else
            ' CUE has no hours field, so minutes keep counting past 59: 1 h 5 min 7 s 200 ms gives
            ' 65 minutes and 15 frames, i.e. "65:07:15".
            Dim lMinutes = pStartTime.Hours * 60 + pStartTime.Minutes
            Return (lMinutes.ToString + ":" + pStartTime.Seconds.ToString.PadLeft(2, "0") + ":" _
                    + lFrames.ToString.PadLeft(2, "0").Substring(0, 2)) ' Padding to make sure '2 digits'
        End If
    End Function

End Class
