Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.Utils.CommonDialogs
Imports VelsaVo
Imports VelsaVo.modUtils
Imports TaggingApp.IsolatedStorage

Partial Public Class frmRenameMusicVideos
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Add Files Menu and Methods"


    Private Sub AddMatroskaChpteredFileToGrid(pOriginalFileName As String, pNewFileName As String, pType As String, pFolderName As String, pMatroskaFile As MatroskaFile)

        Dim dr As DataRow

        Try

            ' Fewer than two chapters, zero included, gives one row from the file's master
            ' tags. Start, end and duration are filled only when exactly one chapter exists.
            If pMatroskaFile.Chapters.Count < 2 Then

                'If 1 Chapter Use Master Tags for Track Details
                dr = mdtFiles.NewRow
                With dr
                    .Item("Original") = pOriginalFileName       'this adds the root music file name (ie StillRollin.mkv) that can be used to group all track files together in the Renam Form (Matroska files have a parent group and tracks are chapters).
                    .Item("NewName") = pNewFileName
                    .Item("Type") = pType
                    .Item("Folder") = pFolderName
                    .Item("Artist") = pMatroskaFile.Tags("Artist")
                    .Item("Title") = pMatroskaFile.Tags("Title")
                    .Item("Track") = pMatroskaFile.Tags("Track")
                    .Item("Album") = pMatroskaFile.Tags("Album")
                    .Item("AlbumArtist") = pMatroskaFile.Tags("AlbumArtist")
                    .Item("Year") = pMatroskaFile.Tags("Date_Recorded")
                    .Item("Genre") = pMatroskaFile.Tags("Genre")
                    .Item("Comment") = pMatroskaFile.Tags("Comment")
                    .Item("TrackCount") = GetInt(pMatroskaFile.Tags("TOTAL_PARTS"))
                    .Item("Disc") = pMatroskaFile.Tags("Disc")
                    .Item("DiscCount") = pMatroskaFile.Tags("DiscCount")
                    .Item("DiscSubTitle") = pMatroskaFile.Tags("DiscSubTitle")
                    .Item("Remixed") = pMatroskaFile.Tags("Remixed_By")
                    .Item("MUSICBRAINZ_ARTISTID") = pMatroskaFile.Tags("MUSICBRAINZ_ARTISTID")
                    .Item("MUSICBRAINZ_ALBUMARTISTID") = pMatroskaFile.Tags("MUSICBRAINZ_ALBUMARTISTID")
                    .Item("MUSICBRAINZ_ALBUMID") = pMatroskaFile.Tags("MUSICBRAINZ_ALBUMID")
                    .Item("MUSICBRAINZ_RELEASEGROUPID") = pMatroskaFile.Tags("MUSICBRAINZ_RELEASEGROUPID")
                    .Item("Cover") = Nothing
                    .Item("IsChapter") = True
                    .Item("MatroskaFileID") = pMatroskaFile.MatroskaFileID
                    .Item("ChapterIndex") = 0
                    .Item("NoOfChapters") = pMatroskaFile.Chapters.Count        'this adds the number of chapters to test for single track (1 chapter)
                    If pMatroskaFile.Chapters.Count = 1 Then
                        .Item("StartTimeDec") = pMatroskaFile.Chapters(0).StartTimeDec
                        .Item("EndTimeDec") = pMatroskaFile.Chapters(0).EndTimeDec
                        .Item("Duration") = pMatroskaFile.Chapters(0).DurationDec
                    End If
                End With
                mdtFiles.Rows.Add(dr)       'need to add the row to the data table after all values have be assigned (ie performed within the with block)

            Else

                'If more than one Chapter Use Matroska file Chapter Tags for Track Details
                Dim ChapterIndex As Integer = 0
                ' Two or more chapters give one row per chapter, all sharing the same Original
                ' name so they group together. ChapterIndex counts from 0 in chapter order.
                For Each vMatroskaChapter As MatroskaChapter In pMatroskaFile.Chapters
                    dr = mdtFiles.NewRow
                    With dr
                        .Item("Original") = pOriginalFileName       'this adds the root music file name (ie StillRollin.mkv) that can be used to group all track files together in the Renam Form (Matroska files have a parent group and tracks are chapters).
                        .Item("NewName") = pNewFileName
                        .Item("Type") = pType
                        .Item("Folder") = pFolderName
                        ' An empty chapter Artist falls back to the file's master Artist.
                        ' Title, Genre and Comment have no such fallback.
                        .Item("Artist") = If(GetString(vMatroskaChapter.ChapterTags("Artist")) = "", pMatroskaFile.Tags("Artist"), vMatroskaChapter.ChapterTags("Artist"))
                        .Item("Title") = vMatroskaChapter.ChapterTags("Title")
                        .Item("Track") = vMatroskaChapter.ChapterTags("Track")
                        .Item("Duration") = vMatroskaChapter.DurationDec
                        .Item("Album") = pMatroskaFile.Tags("Album")
                        .Item("AlbumArtist") = pMatroskaFile.Tags("AlbumArtist")
                        .Item("Year") = pMatroskaFile.Tags("Date_Recorded")
                        .Item("Genre") = vMatroskaChapter.ChapterTags("Genre")
                        .Item("Comment") = vMatroskaChapter.ChapterTags("Comment")
                        If pMatroskaFile.Chapters.Count = 1 Then
                            .Item("TrackCount") = GetInt(pMatroskaFile.Tags("TOTAL_PARTS"))
                        Else
                            ' In this branch TrackCount is the chapter count, not the
                            ' TOTAL_PARTS tag.
                            .Item("TrackCount") = pMatroskaFile.Chapters.Count
                        End If
                        .Item("Disc") = pMatroskaFile.Tags("Disc")
                        .Item("DiscCount") = pMatroskaFile.Tags("DiscCount")
                        .Item("DiscSubTitle") = pMatroskaFile.Tags("DiscSubTitle")
                        .Item("Remixed") = pMatroskaFile.Tags("Remixed_By")
                        .Item("MUSICBRAINZ_ARTISTID") = pMatroskaFile.Tags("MUSICBRAINZ_ARTISTID")
                        .Item("MUSICBRAINZ_ALBUMARTISTID") = pMatroskaFile.Tags("MUSICBRAINZ_ALBUMARTISTID")
                        .Item("MUSICBRAINZ_ALBUMID") = pMatroskaFile.Tags("MUSICBRAINZ_ALBUMID")
                        .Item("MUSICBRAINZ_RELEASEGROUPID") = pMatroskaFile.Tags("MUSICBRAINZ_RELEASEGROUPID")
                        .Item("Cover") = Nothing
                        .Item("IsChapter") = True
                        .Item("MatroskaFileID") = pMatroskaFile.MatroskaFileID
                        .Item("NoOfChapters") = pMatroskaFile.Chapters.Count        'this adds the number of chapters
                        .Item("ChapterIndex") = ChapterIndex
                        .Item("StartTimeDec") = vMatroskaChapter.StartTimeDec
                        .Item("EndTimeDec") = vMatroskaChapter.EndTimeDec
                    End With
                    ChapterIndex += 1

                    ' Rows are added one per chapter, so an exception part way through leaves
                    ' the earlier chapter rows in the table.
                    mdtFiles.Rows.Add(dr)       'need to add the row to the data table after all values have be assigned (ie performed within the with block)

                Next vMatroskaChapter

            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error in AddRowToGrid for " & pOriginalFileName & vbCrLf & ex.Message)
        End Try

    End Sub


    Private Sub btnAddFiles_Click(sender As Object, e As EventArgs) Handles btnAddFiles.Click
        'select the file to add to the grid


        _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)
        If _LastFolderSelected <> "" Then XtraAddFilesDialog.InitialDirectory = _LastFolderSelected

        If mSupportedFileMediaTypesForProcessing = "" Then
            ' The extension lists are space-separated patterns, and the dialog filter needs
            ' them joined by ";". The audio-only list is used only when the full media list is
            ' empty.
            XtraAddFilesDialog.Filter = "Audio Media Files|" & mSupportedAudioFileTypesForProcessing.Replace(" ", ";")
        Else
            XtraAddFilesDialog.Filter = "Media Files|" & mSupportedFileMediaTypesForProcessing.Replace(" ", ";")

        End If


        Try

            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            If XtraAddFilesDialog.ShowDialog(Me) = DialogResult.OK Then

                If XtraAddFilesDialog.FileNames.Length > 0 Then

                    Dim vFile As New FileInfo(XtraAddFilesDialog.FileName)
                    ' The remembered folder comes from FileName, the first selected file, and
                    ' is written to the configuration before any file is loaded.
                    mLastFolder = vFile.DirectoryName
                    _LastFolderSelected = vFile.DirectoryName
                    UcntrlTagEditor1.LastFolderSelected = _LastFolderSelected
                    ConfigManager.Write("MVRenameListFolder", _LastFolderSelected)
                    ConfigManager.Persist()


                    ' Reset before the loop so one batch's track tags do not carry into the
                    ' next.
                    _ImportedFilesHaveTrackNumbers = False      'to be set in LoadFileIntoGrid Method

                    With GridView1
                        ' BeginUpdate holds back repaints while rows are added and must be
                        ' paired with the EndUpdate below.
                        .BeginUpdate()
                        Try

                        Dim vFilesCount As Integer = XtraAddFilesDialog.FileNames.Length

                        With ProgressBarControl2
                            .Properties.Minimum = 0
                            .Properties.Maximum = 100
                            .Position = 0
                            .Visible = True
                        End With

                        Dim vModifiedDataRows As New List(Of DataRow)

                        Dim vCounter As Integer = 0
                        ' Natural ordering sorts "2 x" before "10 x". This order is the track
                        ' order used by the automatic numbering below.
                        For Each pFile As String In XtraAddFilesDialog.FileNames.OrderByNatural(Function(X) X, Nothing)
                            vCounter += 1

                            Dim vDataRow As DataRow = LoadFileIntoGrid(New FileInfo(pFile))
                            If vDataRow IsNot Nothing Then
                                vModifiedDataRows.Add(vDataRow)
                            End If
                            _MusicBrainzRealeaseID = ""     'set to blank because not recorded for multiple files
                            ' VB "/" is floating-point division, so 3 of 8 files gives 37.5,
                            ' which CInt rounds to 38.
                            ProgressBarControl2.Position = CInt(vCounter / vFilesCount * 100)
                        Next

                        'Add Track count values and new names if imported file names do not have Track numbers in file names and at least one file was imported
                        'Note: this procedure executed if imported files do not have track nubers that were lookuped up on MusicBrainz (ie importing many new files)
                        If Not _ImportedFilesHaveTrackNumbers And vModifiedDataRows.Count > 0 Then
                            ' Only rows from non-Matroska files are numbered, 1 to n in sorted
                            ' file order. Example: 4 files without track tags become tracks 1
                            ' to 4, each with TrackCount 4 unless a count above 0 was already
                            ' read.
                            vCounter = 1    'start at track 1
                            For Each dr As DataRow In vModifiedDataRows
                                dr.Item("Track") = vCounter
                                If GetInt(dr.Item("TrackCount")) = 0 Then dr.Item("TrackCount") = vModifiedDataRows.Count
                                UpdateTrackNewName(dr, _UseArtistInFileName, "")
                                vCounter += 1
                            Next

                        End If

                        Finally
                            .EndUpdate()
                            ProgressBarControl2.Visible = False
                        End Try

                        .BestFitColumns()
                        .ExpandAllGroups()

                        .Invalidate()

                        Try
                            'set row focus
                            If GridView1.IsValidRowHandle(_LastRowHandleAdded) Then
                                If .IsGroupRow(_LastRowHandleAdded) Then
                                    Dim vFirstChildHandle As Integer = .GetChildRowHandle(_LastRowHandleAdded, 0)
                                    .SelectRow(vFirstChildHandle)
                                Else
                                    Dim vParentHandle As Integer
                                    vParentHandle = GridView1.GetParentRowHandle(_LastRowHandleAdded)
                                    Dim vFirstChildHandle As Integer = .GetChildRowHandle(vParentHandle, 0)
                                    .SelectRow(vFirstChildHandle)

                                End If
                            End If
                        Catch ex As Exception
                        End Try

                    End With

                    EnableDisableControls()

                End If
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the chapter field range of the first Menu stream from MediaInfo. No menu stream
    ''' gives an empty string and False. An End minus Begin of 1 or less also gives False, so
    ''' such files take the single-file path. Any failure, such as a non-numeric value for CInt,
    ''' is swallowed and also gives False.
    ''' </summary>
    Private Function DoesMKVHaveChapters(pFilePath As String) As Boolean

        ' Returns True if a Chapters tags detected

        Try

            'First use mid-level MediaInfo method to test if MKV file with one audio - no chapter tags exists
            Using MI As New MediaInfo(pFilePath)

                Dim ChapterBegin As String = MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name)
                If ChapterBegin = "" Then Return False

                Dim vStartchapterPosition As Integer = CInt(MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name))
                Dim vEndchapterPosition As Integer = CInt(MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name))

                If vEndchapterPosition - vStartchapterPosition > 1 Then

                    Return True
                End If

            End Using

        Catch ex As Exception
        End Try

        Return False

    End Function

    Private Function LoadFileIntoGrid(MusicFile As FileInfo) As DataRow

        ' returns the data row added - typically used to add track information into the grid for tagging and renaming purposes
        Dim mRow As DataRow = Nothing
        'select each file to add

        Dim FilesAdded As Integer = 0
        Dim vExtension As String = ""
        Dim vTagInfo As clsAlbumTrackTags
        Dim vTrackTime As String = "0"

        vExtension = MusicFile.Extension

        'For the purpose of tagging and renaming (and others?) process all Music and Coverfiles 
        If MusicFile.Extension = ".mkv" Or MusicFile.Extension = ".mka" Then
            'if file is a matroska file - may add tracks that are chapters to 
            If DoesMKVHaveChapters(MusicFile.FullName) Then
                LoadMatroskaTagsANdChapter(MusicFile)
                ' Matroska rows are returned as Nothing, so they are left out of the automatic
                ' track numbering in btnAddFiles_Click.
                Return Nothing
            Else            'mkv file has no chapters, process as a single music file
                ' A Matroska file without chapters still goes through
                ' AddMatroskaChpteredFileToGrid, which gives it one row built from its master
                ' tags.
                Dim vMatroskaFile As New MatroskaFile(MusicFile)
                vMatroskaFile.GetMetadata()

                ' Dictionary.Add throws on a MatroskaFileID already in the list. This branch
                ' is outside the Try below, so the exception ends the whole add loop in
                ' btnAddFiles_Click and is reported there.
                _MatroskaFilesList.Add(vMatroskaFile.MatroskaFileID, vMatroskaFile)
                AddMatroskaChpteredFileToGrid(MusicFile.Name, MusicFile.Name, MusicFile.Extension, MusicFile.Directory.FullName, vMatroskaFile)
                Return Nothing

            End If

        Else
            Try

                ' This is a substring test on the whole extension list, lower-cased first. A
                ' file that fails it is skipped without a message and returns Nothing.
                If vExtension <> "" AndAlso mSupportedFileMediaTypesForProcessing.Contains(vExtension.ToLower) Then
                    FilesAdded += 1

                    vTrackTime = GetMediaFileDurationInMMSS(MusicFile.FullName)

                    If _AudioOrVideoFileContext = "Video" Then      'get the album artist
                        'get the album artist and album name for the first file added to the add music file list

                        If FilesAdded = 1 Then
                            mAlbumArtist = ""
                            mAlbumName = ""
                            GetArtistAndTitleFromFileFolderName(MusicFile.Directory.Name, mAlbumArtist, mAlbumName)

                            'remove any text bracketed items in the Album Name (these are typically something different to the release name (ie qualifalyer, volume name etc standard album names
                            mAlbumName = RemoveBracketedTextFromString(mAlbumName)

                            'if announymouse video folder may not have Album Name, so check to see if this is the case and if it it resolve by using second last folder name
                            If mAlbumArtist = "" And mAlbumName = "" Then
                                ' Not binds tighter than Or, so the fallback runs when the
                                ' folder name has no spaced hyphen, or when it has a spaced en
                                ' dash. The parent folder name then becomes the album artist.
                                ' A folder at a drive root has no Parent, and the resulting
                                ' exception is caught below.
                                If Not MusicFile.Directory.Name.Contains(" - ") Or
                                        MusicFile.Directory.Name.Contains(" – ") Then      'the latter condition specifically focuses on folder names with anynymouse video show naming convention (ie Natalie Imbruglia - spinning (The Wallflowers Live in Sydney (1997-10-02)
                                    mAlbumArtist = MusicFile.Directory.Parent.Name
                                    mAlbumName = RemoveBracketedTextFromString(MusicFile.Directory.Name)

                                End If
                            End If
                        End If


                        vTagInfo = GetMusicFileTags(MusicFile.FullName)

                        ' Any one file with a track tag above 0 sets the flag for the whole
                        ' batch, which stops the automatic numbering of all files in
                        ' btnAddFiles_Click.
                        If GetInt(vTagInfo.Track) > 0 Then
                            _ImportedFilesHaveTrackNumbers = True
                        End If


                        If MusicFile.Extension = ".mkv" Then
                            mRow = AddRowToGrid(MusicFile.Name, MusicFile.Name, MusicFile.Extension, MusicFile.Directory.FullName, vTrackTime, New clsAlbumTrackTags)
                        Else
                            mRow = AddRowToGrid(MusicFile.Name, MusicFile.Name, MusicFile.Extension, MusicFile.Directory.FullName, vTrackTime, vTagInfo)

                        End If
                    Else

                        'If Audio file - also get header tag info (Artist, title, Album etc
                        vTagInfo = GetMusicFileTags(MusicFile.FullName)

                        If GetInt(vTagInfo.Track) > 0 Then
                            _ImportedFilesHaveTrackNumbers = True
                        End If

                        'Through file with no track tags, only add file name tagx
                        If vTagInfo.Artist = "" Then vTagInfo.Artist = mAlbumArtist
                        If vTagInfo.Album = "" Then vTagInfo.Album = mAlbumName
                        ' The fallback title is the file name without extension, passed
                        ' through RemoveLeadingNumbers.
                        If vTagInfo.Title = "" Then vTagInfo.Title = RemoveLeadingNumbers(Path.GetFileNameWithoutExtension(MusicFile.Name))

                        If MusicFile.Extension = ".mkv" Or MusicFile.Extension = ".mka" Then
                            mRow = AddRowToGrid(MusicFile.Name, MusicFile.Name, MusicFile.Extension, MusicFile.Directory.FullName, vTrackTime, New clsAlbumTrackTags)
                            chkJRiverXMLFiles.Visible = True

                        Else
                            mRow = AddRowToGrid(MusicFile.Name, MusicFile.Name, MusicFile.Extension, MusicFile.Directory.FullName, vTrackTime, vTagInfo)

                        End If
                    End If
                End If

            Catch ex As Exception
                ' The error is shown and the method still returns mRow, which is Nothing
                ' unless the row was already added.
                XtraMessageBox.Show("Error in LoadFileIntoGrid for " & MusicFile.FullName & vbCrLf & ex.Message)
            End Try

            Return mRow

        End If

    End Function

    Private Sub LoadMatroskaTagsANdChapter(pMusicFile As FileInfo)

        Dim vMatroskaFile As New MatroskaFile(pMusicFile)       'get global and chapter tags
        vMatroskaFile.GetMetadata()

        _MatroskaFilesList.Add(vMatroskaFile.MatroskaFileID, vMatroskaFile)
        AddMatroskaChpteredFileToGrid(pMusicFile.Name, pMusicFile.Name, pMusicFile.Extension, pMusicFile.Directory.FullName, vMatroskaFile)

    End Sub

    Private Sub btnPaste_Click(sender As Object, e As EventArgs) Handles btnPaste.Click
        'add ability to paste new file names (one per line) from clipboard to list grid into the Newname column
        'ucntrlTagEditor has it's own procedure to update track title and rwnames and therefore must be handled separately


        If mdtFiles.Rows.Count = 0 Then
            XtraMessageBox.Show("Can Not Paste New file names until after you add files from a folder", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        'First Check Clipboard contents for file names (text)
        Dim vClipboardText As String

        Dim mEditRichText As New frmRichTextConvertAndEdit("")

        'Preload the text editor with the clipboard text
        vClipboardText = Clipboard.GetText(TextDataFormat.UnicodeText)

        If vClipboardText.Length > 0 Then
            mEditRichText.MemoEdit1.Text = RemoveLeadingNumbersIfAllTextStartWithANumber(vClipboardText)
            mEditRichText.MemoEdit1.DeselectAll()

        End If

        ' The editor is preloaded with the clipboard text, but everything below re-reads the
        ' clipboard, not MemoEdit1. Any result other than Cancel continues.
        If mEditRichText.ShowDialog(Me) <> DialogResult.Cancel Then
            Dim UsePHScriptOptionEnabled As Boolean = True     'assume that new file names will start with track numbers followed by a PH script for importing track tags 

            Dim PasteStoppedBecauseIncorrectTagSeparator As Boolean = False

            'CHeck if at least some text exists if so test if track names contain the PH track separator "|", and remove.. 
            Dim vTextLine As String
            Dim vLineCount As Integer = 0

            If Clipboard.ContainsText Then
                vClipboardText = Clipboard.GetText(TextDataFormat.UnicodeText)


                If vClipboardText.Length > 0 Then

                    Using MyStringToRead As New StringReader(Clipboard.GetText(TextDataFormat.UnicodeText))
                        While MyStringToRead.Peek <> -1
                            vLineCount += 1
                            vTextLine = MyStringToRead.ReadLine.ToString.Trim
                            Select Case vLineCount
                                Case 1
                                    If Not vTextLine.StartsWith("CHAPTER01=") Then
                                        Exit While
                                    End If
                                Case 2
                                    If vTextLine.StartsWith("CHAPTER01NAME=") Then       'is YouTube Downloaded chapter info - with interspersed artist name on odd lines
                                        PasteStoppedBecauseIncorrectTagSeparator = True
                                        Exit While
                                    Else
                                        Exit While
                                    End If
                            End Select
                        End While
                    End Using

                    'If is a cut and paste of the YouTube downloadable chapters text info add lines of track names only as tracks do not contain Artist name

                    If PasteStoppedBecauseIncorrectTagSeparator Then
                        vLineCount = 0

                        Using MyStringToRead As New StringReader(Clipboard.GetText(TextDataFormat.UnicodeText))
                            While MyStringToRead.Peek <> -1
                                Try
                                    ' Substring(14) skips a 14-character prefix such as
                                    ' "CHAPTER01NAME=". Each chapter time line is skipped and
                                    ' the name line after it becomes the Title of the row for
                                    ' that chapter. A line shorter than 14 characters throws and
                                    ' ends the paste.
                                    MyStringToRead.ReadLine()
                                    vTextLine = MyStringToRead.ReadLine.ToString.Substring(14).Trim
                                    mdtFiles.Rows(vLineCount).Item("Title") = vTextLine

                                Catch ex As Exception
                                    'Exit on error meaning nothing pasted from clipboard
                                    Dim vExceptionLineCount As Integer = vLineCount
                                    Dim vMdtRowCount As Integer = mdtFiles.Rows.Count
                                    Exit While
                                End Try

                                vLineCount += 1

                                If vLineCount > mdtFiles.Rows.Count Then Exit While

                            End While
                        End Using

                    Else            'import standard playlist or titles presented on separate lines that contains Artist and tack ofdered based on line number
                        'this procedure will typically also paste artist name where it exists in the pipe separated track name file (ie Artist|Title|Track etcm anthamic with the PH Track tag editing protocol

                        ' first test how many lines start with a track number in the clipboard text
                        ' second paste in if only one reference to the track at the start of track names (ie 38 - The Idner World Of Johnnie 'Guitar' Watson)

                        'First test how many lines start with a track number in the clipboard text

                        Using MyStringToRead As New StringReader(Clipboard.GetText(TextDataFormat.UnicodeText))
                            While MyStringToRead.Peek <> -1
                                vTextLine = MyStringToRead.ReadLine.ToString.Trim

                                'If the line does not start with a track number...
                                If Not DoesStringStartWithANumber(vTextLine) Then
                                    ' A single line without a leading number switches the
                                    ' whole paste to generated numbering.
                                    UsePHScriptOptionEnabled = False
                                End If

                                vLineCount += 1
                            End While
                        End Using


                        ' now add the clipboard text to the grid data table
                        Dim vFileNameOrTitleFromClipboard As String = ""
                        Dim vArtistPart As String

                        vLineCount = 0

                        Using MyStringToRead As New StringReader(Clipboard.GetText(TextDataFormat.UnicodeText))
                            While MyStringToRead.Peek <> -1
                                Try
                                    vFileNameOrTitleFromClipboard = MyStringToRead.ReadLine.ToString.Trim

                                    If vFileNameOrTitleFromClipboard.Contains("|") Then
                                        ' The part after the first "|" becomes the row's
                                        ' Artist and the part before it the title, and any
                                        ' further parts are ignored. A line ending in "|" sets
                                        ' Artist to an empty string.
                                        Dim vNameParts() As String = vFileNameOrTitleFromClipboard.Split("|", StringSplitOptions.None)
                                        If vNameParts.Count > 1 Then        'test if artst part exists
                                            vArtistPart = vNameParts(1).Trim

                                            mdtFiles.Rows(vLineCount).Item("Artist") = vArtistPart
                                            vFileNameOrTitleFromClipboard = vNameParts(0).Trim      'this assumes that the desired representation of the line of text from the clipboard is in the first part "|" separated position
                                        End If

                                    End If

                                    If UsePHScriptOptionEnabled Then        'all file names already start with a track number
                                        ' Lines that are already numbered are used unchanged
                                        ' as the new name, with only the row's Type appended.
                                        mdtFiles.Rows(vLineCount).Item("NewName") = vFileNameOrTitleFromClipboard & mdtFiles.Rows(vLineCount).Item("Type")
                                        mdtFiles.Rows(vLineCount).Item("Title") = RemoveLeadingNumbers(vFileNameOrTitleFromClipboard)
                                    Else
                                        ' Without numbered lines, the number comes from the
                                        ' line position. The first line becomes "01. " plus
                                        ' the text plus the row's Type, the tenth becomes "10.
                                        ' ", and from the hundredth on the number has three
                                        ' digits.
                                        mdtFiles.Rows(vLineCount).Item("NewName") = (vLineCount + 1).ToString.PadLeft(2, "0"c) & ". " & vFileNameOrTitleFromClipboard & mdtFiles.Rows(vLineCount).Item("Type")
                                        mdtFiles.Rows(vLineCount).Item("Title") = RemoveLeadingNumbers(vFileNameOrTitleFromClipboard)
                                    End If

                                Catch ex As Exception
                                    'Exit on error meaning nothing pasted from clipboard
                                    If vLineCount > mdtFiles.Rows.Count Then

                                        Exit While
                                    End If

                                End Try

                                vLineCount += 1

                                If vLineCount > mdtFiles.Rows.Count Then

                                    Exit While
                                End If

                            End While
                        End Using
                    End If

                    GridView1.RefreshData()


                    If GridView1.GetSelectedRows.Count > 1 Then
                        UcntrlTagEditor1.LoadTagFromGrid("All")
                    ElseIf GridView1.GetSelectedRows.Count = 1 Then
                        Dim vSelectedRows() = GridView1.GetSelectedRows
                        UcntrlTagEditor1.LoadTagsFromGridRow(vSelectedRows(0))
                    End If
                Else
                    XtraMessageBox.Show("Clipboard does Not contain text (list of track/file names)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                XtraMessageBox.Show("Clipboard does Not contain text (list of track/file names)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If


            EnableDisableControls()

        End If

    End Sub

#End Region

#Region "Tag and Rename button Click"

    Private Sub btgTagAndRename_Click(sender As Object, e As EventArgs) Handles btnTagAndRename.Click
        'Set group rows to the current file tags, rename all task/files, update all file tags

        If mdtFiles.Rows.Count = 0 Then
            'Show no files loaded in grid error message
            Dim msg As String = "Cannot tag files. No files in list"

            XtraMessageBox.Show(msg)
            Exit Sub
        Else

            ' "Tagging" is a flag read by btnRename_Click. While it is set, the rename result
            ' text is stored here instead of shown, so one combined message appears below. It
            ' is cleared at the end so a later rename shows its own box.
            _TagAndRenameMessage = "Tagging"

            Dim vTaggingRowsCount As Integer = SaveAllGridTagsToFiles() '  call tagging method - have this method display any error messages
            ' -1 means tagging did not complete, and then no rename runs.
            If vTaggingRowsCount <> -1 Then         'if tagging has completed then rename
                btnRename_Click(Nothing, Nothing)
                Dim vMsg As String = ""
                If vTaggingRowsCount = 1 Then
                    vMsg = "Tagging Saved for selected row (file) only"
                ElseIf vTaggingRowsCount = mdtFiles.Rows.Count Then
                    vMsg = "Tagging Saved for all rows (files)"
                Else
                    vMsg = "Tagging Saved for " & vTaggingRowsCount & " selected rows (files) of " & mdtFiles.Rows.Count & " rows (files) in the grid"

                End If

                ' If the rename stopped early, the stored text still reads "Tagging".
                ShowAutoCloseMessageBox(vMsg & vbCrLf & vbCrLf & _TagAndRenameMessage, 5000)

            End If
            _TagAndRenameMessage = ""
        End If
    End Sub

#End Region

#Region "Rename Selected Folders Section" 'This section handles all methods necessary to rename files (in the mdtfiles database) from the selected rows in the grid

    Private Sub btnRename_Click(sender As Object, e As EventArgs) Handles btnRename.Click

        Dim vCount As Integer
        Dim vRow As DataRow
        Dim vGroupRowHandles As List(Of Integer) = GetAllGroupRowHandles()
        Dim vSelectedRowHandles As List(Of Integer) = GridView1.GetSelectedRows.ToList
        If vGroupRowHandles.Count = 0 Or vSelectedRowHandles.Count = 0 Then
            XtraMessageBox.Show("No files (rows) selected" & vbCrLf & vbCrLf & "Click on any row to select one. " &
                 "Use 'CTRL + A' keys to select All." & vbCrLf &
                   "Use 'CTRL' or 'SHIFT' keys and 'click' for selected multiple rows or range",
                   "No files (rows) selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim vDataRowList As New ArrayList

        Dim vLastSelectedRow As Integer = GridView1.SelectedRowsCount - 1
        For vCount = 0 To vLastSelectedRow
            ' Group rows have negative handles and are skipped, so only data rows are checked.
            If GridView1.GetSelectedRows(vCount) >= 0 Then
                vRow = GridView1.GetDataRow(GridView1.GetSelectedRows(vCount))

                'Add the data row if a standard music file or if Matroska file, ensure to act only on each level one file not the track chapters (subfiles)

                If GetInt(vRow.Item("MatroskaFileID")) = 0 Then
                    vDataRowList.Add(GridView1.GetDataRow(GridView1.GetSelectedRows(vCount)))

                Else
                    ' is a matroska file, only add if the number of chapters < 2
                    If GetInt(vRow.Item("NoOfChapters")) < 2 Then vDataRowList.Add(GridView1.GetDataRow(GridView1.GetSelectedRows(vCount)))

                End If

            End If

        Next vCount

        ' vDataRowList only decides whether any valid row is selected. Renaming itself works
        ' by group.
        If vDataRowList.Count = 0 Then Exit Sub         'if no valid rows added exil sub


        ' Identify the groups (folders) to rename on the Album Tracks Details tab only
        ' Note: Group handlers may not be in the order selected (may be in the complete datatable order).

        'add each group that has at least one selected child row
        Dim vSelectedGroupRowHandles As New List(Of Integer)
        ' With several groups, a group is taken when any of its direct children is selected,
        ' and Exit For keeps each group in the list once. A single group is taken without
        ' checking the selection.
        If vGroupRowHandles.Count > 1 Then
            For Each vGroupRowhandle As Integer In vGroupRowHandles
                For vCount = 0 To GridView1.GetChildRowCount(vGroupRowhandle) - 1
                    Dim vChildRowHandle As Integer = GridView1.GetChildRowHandle(vGroupRowhandle, vCount)

                    If vSelectedRowHandles.Contains(vChildRowHandle) Then
                        vSelectedGroupRowHandles.Add(vGroupRowhandle)       'strategy (a bit complex for an empty result) - if any selected child rows are members of the passed groupRowHandle then add the groupRowHandle to the Selected Groups list and exit the loop
                        Exit For
                    End If
                Next
            Next

        Else
            vSelectedGroupRowHandles.Add(vGroupRowHandles(0))       'add the only group handle to the list as no need to perform the more complex (above) process to test for validity of single group

        End If

        For Each vSelectedGroupRowHandle As Integer In vSelectedGroupRowHandles
            RenameFilesByGroupHandle(vSelectedGroupRowHandle)
        Next

        ' When called from btgTagAndRename_Click the flag is "Tagging", so the text is stored
        ' for that handler to show and no box appears here.
        If vSelectedGroupRowHandles.Count = 1 Then
            If _TagAndRenameMessage <> "Tagging" Then
                ShowAutoCloseMessageBox("Renaming Completed for one folder", 5000)
            Else

                _TagAndRenameMessage = "Renaming Completed for one folder"
            End If
        Else
            If _TagAndRenameMessage <> "Tagging" Then
                ShowAutoCloseMessageBox("Renaming Completed for " & vSelectedGroupRowHandles.Count & " folders", 5000)
            Else

                _TagAndRenameMessage = "Renaming Completed For " & vSelectedGroupRowHandles.Count & " folders"
            End If
        End If

    End Sub

#End Region 'This section handles all methods necessary to rename files (in the mdtfiles database) from the selected rows in the grid


End Class
