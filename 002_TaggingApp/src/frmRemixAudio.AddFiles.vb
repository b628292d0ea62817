' Partial form code that fills the remix grid with audio files picked one by one, from one or more
' folders, or from a whole folder tree, and removes selected rows again. Each route reads channel
' count, layout, bit depth and sampling rate through GetMediaInfo. It then keeps only files whose
' channel count suits the remix option held in the shared mode flags, reads their tags with
' GetArtistName and adds a row with AddRecordToGridView. Folders that contributed rows are
' recorded in _FoldersProcessed with their last write time, and the last folder chosen is kept in
' _LastFolderSelected and persisted under LastResampleFolder. GetNumberOfSourceChannelsToFind is
' called before any file is examined, and Application.DoEvents keeps the form responsive while
' mStopProcessing is polled between folders of a tree scan.
Imports System.IO
Imports DevExpress.Utils.CommonDialogs
Imports DevExpress.XtraEditors
Imports VelsaVo
Imports File = TagLib.File

Partial Public Class frmRemixAudio
    Inherits XtraForm

    ''' <summary>
    ''' Scans the chosen folder and every visible subfolder beneath it. The stop flag and folder
    ''' counter are reset first, and nothing happens unless CheckIfRemixOptionSelected returns True,
    ''' since every channel filter below depends on the option flags.
    ''' </summary>
    Private Sub btnAddSubFolderFiles_Click(sender As Object, e As EventArgs) Handles btnAddSubFolderFiles.Click

        mStopProcessing = False
        _SubFolderCount = 0
        If CheckIfRemixOptionSelected() = False Then Exit Sub

        Dim lDirInfo As DirectoryInfo

        Try

            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer

            ' The stored folder is passed through GetInitialDirectory before use, and the dialog
            ' only gets a starting path when the result is non-empty.
            _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)

            If _LastFolderSelected <> "" Then
                XtraFolderBrowserDialog1.SelectedPath = _LastFolderSelected
            End If

            ' This dialog uses the global gFolderDialogStyle and does not set Multiselect itself,
            ' which is why the multi-folder handler resets Multiselect to False after use.
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle

            Dim lResult As DialogResult = XtraFolderBrowserDialog1.ShowDialog(Me)

            If lResult = DialogResult.OK Then

                lDirInfo = New DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                _LastFolderSelected = lDirInfo.FullName

                ' The chosen folder is saved and persisted before the scan starts, so it is kept
                ' even if the scan is stopped or fails.
                ConfigManager.Write("LastResampleFolder", _LastFolderSelected)

                ConfigManager.Persist()

                ' Must run before ProcessDirectoryTree, because the filters in GetMediaInfo and
                ' ImportFolderFiles compare against _NO_OF_SOURCE_CHANNELS_TO_FIND.
                GetNumberOfSourceChannelsToFind()

                ' Stop is enabled only while the scan runs; the Application.DoEvents calls inside
                ' the recursion let its clicks be handled, and each folder entry checks
                ' mStopProcessing.
                btnStop.Enabled = True

                ProcessDirectoryTree(lDirInfo)

            End If

            ' Also reached when the dialog was cancelled.
            btnStop.Enabled = False

            If mStopProcessing Then
                Label1.Text = "Stopped by User"
                XtraMessageBox.Show("Stopped by User")
            End If

            ' The message uses the total row count of the grid, with singular wording for exactly
            ' one row.
            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 file to process (You can add another folder Or individual files)"
            Else
                Label1.Text = GridView1.DataRowCount & " files to process (You can add another folder Or individual files)"
            End If


            ' Clear, Remove and Convert are only switched on here, never off; btnRemove_Click
            ' turns them off when the grid empties.
            If GridView1.DataRowCount > 0 Then
                btnClear.Enabled = True
                btnRemove.Enabled = True
                btnConvert.Enabled = True
            End If

            LabelProgress.Text = ""

        Catch ex As Exception

            ' Reports failures from the dialog or scan setup; exceptions inside individual folders
            ' are mostly handled lower down by ImportFolderFiles and ProcessDirectoryTree.
            XtraMessageBox.Show("Error: " & ex.Message)
            LabelProgress.Text = ""

        End Try

    End Sub

    ''' <summary>
    ''' Depth-first walk: a folder's own files are imported before its subfolders are visited, so
    ''' rows appear parent first, then children. The stop flag is checked on entry to each folder,
    ''' so a stop takes effect at the next folder boundary, not midway through a folder's files.
    ''' </summary>
    Private Sub ProcessDirectoryTree(pDirectory As DirectoryInfo)

        If mStopProcessing = True Then Exit Sub

        _SubFolderCount += 1

        ' Shows the path relative to the chosen root, e.g. root C:\Music and folder C:\Music\A\B
        ' gives "..A\B"; the root itself has no trailing backslash to match, so it shows in full.
        LabelProgress.Text = "Processing folder: " & pDirectory.FullName.Replace(_LastFolderSelected & "\", "..")
        Application.DoEvents()

        ' The no-media message is suppressed so that a tree with many unsuitable folders does not
        ' raise one dialog per folder. ImportFolderFiles skips the files of a folder named
        ' Remixed, but its subfolders are still walked below.
        ImportFolderFiles(pDirectory, True)

        Try

            ' If GetDirectories throws, for example on a folder that cannot be read, the exception
            ' is swallowed and the remaining subfolders of this folder are not visited.
            For Each lSubFolder As DirectoryInfo In pDirectory.GetDirectories()
                ' Hidden or system folders and any folder named $RECYCLE.BIN are not entered.
                If (lSubFolder.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 And
                        lSubFolder.Name <> "$RECYCLE.BIN" Then
                    ProcessDirectoryTree(lSubFolder)
                End If
                ' Lets pending UI events, including a Stop click, run between subfolders.
                Application.DoEvents()
            Next lSubFolder

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Imports the files directly inside one or more chosen folders, without descending into
    ''' subfolders. Each folder is imported with the no-media message enabled, so an unsuitable
    ''' folder reports itself individually.
    ''' </summary>
    Private Sub btnAddFolderFiles_Click(sender As Object, e As EventArgs) Handles btnAddFolderFiles.Click

        Dim lLastFolder As String = ""

        mStopProcessing = False
        If CheckIfRemixOptionSelected() = False Then Exit Sub

        Try

            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer

            ' Unlike the tree handler, the stored folder is used as it stands and only if it still
            ' exists.
            If _LastFolderSelected <> "" AndAlso Directory.Exists(_LastFolderSelected) Then
                XtraFolderBrowserDialog1.SelectedPath = _LastFolderSelected
            End If

            XtraFolderBrowserDialog1.Title = "Select folder(s) - CTRL+Click selects multiple"
            XtraFolderBrowserDialog1.ShowNewFolderButton = False
            ' Multiselect and the classic style are set for this handler only; the same dialog
            ' component is shared with the tree handler.
            XtraFolderBrowserDialog1.Multiselect = True

            XtraFolderBrowserDialog1.DialogStyle = FolderBrowserDialogStyle.ClassicDialog

            Dim lResult As DialogResult = XtraFolderBrowserDialog1.ShowDialog(Me)

            If lResult = DialogResult.OK Then

                ' Must run before the imports, because their channel filters read
                ' _NO_OF_SOURCE_CHANNELS_TO_FIND.
                GetNumberOfSourceChannelsToFind()

                Dim lDirInfo As DirectoryInfo
                For Each lSelectedFolder In XtraFolderBrowserDialog1.SelectedPaths
                    lLastFolder = lSelectedFolder
                    lDirInfo = New DirectoryInfo(lSelectedFolder)
                    ' Overwritten on each pass, so afterwards it holds the last folder in
                    ' SelectedPaths order.
                    _LastFolderSelected = lDirInfo.FullName
                    ImportFolderFiles(lDirInfo)
                Next

                ' The stored folder is derived from the last selected folder: for one folder the
                ' path goes to GetInitialDirectory as it is; for several, the text ForceParentDir
                ' is appended before the call. Zero selections write nothing.
                Dim lNumberOfFoldersSelected As Integer = XtraFolderBrowserDialog1.SelectedPaths.Count
                If lNumberOfFoldersSelected = 1 Then
                    ConfigManager.Write("LastResampleFolder", GetInitialDirectory(_LastFolderSelected))
                    ConfigManager.Persist()
                ElseIf lNumberOfFoldersSelected > 1 Then
                    ConfigManager.Write("LastResampleFolder", GetInitialDirectory(_LastFolderSelected & "ForceParentDir"))
                    ConfigManager.Persist()
                End If

            End If

            ' Reset so that the tree handler, which does not set Multiselect itself, opens in
            ' single-select mode.
            XtraFolderBrowserDialog1.Multiselect = False

            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 file to process (You can add another folder Or individual files)"
            Else
                Label1.Text = GridView1.DataRowCount & " files to process (You can add another folder Or individual files)"
            End If

            If GridView1.DataRowCount > 0 Then
                btnClear.Enabled = True
                btnRemove.Enabled = True
                btnConvert.Enabled = True
            End If

        Catch ex As Exception

            XtraMessageBox.Show("Error: " & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Adds to the grid each file directly in pDirectory whose extension is supported and whose
    ''' channel count fits the active remix option; subfolders are not read here. When
    ''' pSuppressNoMediaFilesMessage is False, a folder that yields no rows raises a message box.
    ''' </summary>
    Private Sub ImportFolderFiles(pDirectory As DirectoryInfo, Optional pSuppressNoMediaFilesMessage As Boolean = False)

        Dim lFilesListed As Integer = 0
        Dim pLines As New List(Of String)
        Dim lExt As String = ""
        Dim lArtistName As String = ""
        Dim lAlbumName As String = ""
        Dim lTitle As String = ""
        Dim lAlbumArtist As String = ""
        Dim lCategory As String = ""
        Dim lYear As String = ""
        Dim lComments As String = ""
        Dim lGenre As String = ""
        Dim lBitDepth As String = ""
        Dim lSamplingRate As String = ""
        Dim lNoOfChannels As String = ""
        Dim lLastFolder As String = ""
        Dim lChannelLayout As String = ""

        ' A folder named exactly Remixed (case-sensitive) contributes no files; when called from
        ' ProcessDirectoryTree, its subfolders are still visited there.
        If pDirectory.Name = "Remixed" Then
            Exit Sub
        End If

        ' The extension test below is a substring search of the text in
        ' mSupportedFileMediaTypesForProcessing using the lowercased extension; .m4a is accepted
        ' only when _RemixMCHtoStereo is set.
        Dim lMusicFilesTypes = mSupportedFileMediaTypesForProcessing
        If _RemixMCHtoStereo Then lMusicFilesTypes &= " .m4a"

        Try

            ' Files are visited in the order OrderByNatural gives for their names. DoEvents per
            ' file keeps the form responsive, but the stop flag is not checked inside this loop.
            For Each lFile As FileInfo In pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name, Nothing)

                Application.DoEvents()
                lExt = lFile.Extension
                If lExt <> "" AndAlso lMusicFilesTypes.Contains(lExt.ToLower) Then
                    ' GetMediaInfo clears its outputs first, so values never carry over from the
                    ' previous file, and an empty channel string fails every comparison below that
                    ' uses a fixed digit.
                    GetMediaInfo(lFile, lBitDepth, lSamplingRate, lNoOfChannels, lChannelLayout)
                    ' In expert mode a file qualifies if any enabled option's required input
                    ' channel count matches. For example, with _RemixTo5pt1From7pt1 on, an
                    ' 8-channel file is listed and a 6-channel one is not, unless another enabled
                    ' option accepts 6. _RefreshSilentChannels, _DoRemixSpecial and the layout
                    ' options are not consulted in this branch.
                    If _EXPERT_MODE Then
                        If ((_AddSilentChannelToQuad And lNoOfChannels = "4") Or
                                (_AddSilentAddCandLFEToQuad And lNoOfChannels = "4") Or
                                (_RemoveSilentCentreChannel And lNoOfChannels = "5") Or
                                (_RemoveCentreAndSubChannels And lNoOfChannels = "6") Or
                                (_AddSilentCto5chFile And lNoOfChannels = "5") Or
                                (_AddSilentLFEto5chFile And lNoOfChannels = "5") Or
                                (_RemixTo5pt1From7pt1 And lNoOfChannels = "8") Or
                                (_InvertChannelPhase And lNoOfChannels = "6") Or
                                (_UserDefinedRemix And lNoOfChannels = _UserDefinedRemixNoOfInputChannels.ToString)) Then

                            lArtistName = GetArtistName(lFile.FullName, lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre)

                            AddRecordToGridView(Path.GetFileNameWithoutExtension(lFile.Name), lExt, lFile.DirectoryName, lArtistName,
                                                lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre,
                                                lSamplingRate, lNoOfChannels, lChannelLayout)

                            lFilesListed += 1

                        End If
                    Else
                        ' Outside expert mode the options are tried in order and the first match
                        ' wins. Refresh needs 5 or 6 channels, special needs 4, 5 or 6, and
                        ' _RemixMCHtoStereo accepts 4, 5, 6 or 8. The 5.1 layout options come
                        ' next, and last is an exact match with _NO_OF_SOURCE_CHANNELS_TO_FIND.
                        If _RefreshSilentChannels And (lNoOfChannels = "5" Or lNoOfChannels = "6") Then
                            lArtistName = GetArtistName(lFile.FullName, lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre)

                            AddRecordToGridView(Path.GetFileNameWithoutExtension(lFile.Name), lExt, lFile.DirectoryName, lArtistName,
                                                lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre,
                                                lSamplingRate, lNoOfChannels, lChannelLayout)

                            lFilesListed += 1
                        ElseIf _DoRemixSpecial And (lNoOfChannels = "4" Or lNoOfChannels = "5" Or lNoOfChannels = "6") Then
                            lArtistName = GetArtistName(lFile.FullName, lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre)

                            AddRecordToGridView(Path.GetFileNameWithoutExtension(lFile.Name), lExt, lFile.DirectoryName, lArtistName,
                                                lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre,
                                                lSamplingRate, lNoOfChannels, lChannelLayout)

                            lFilesListed += 1
                        ElseIf _RemixMCHtoStereo And (lNoOfChannels = "4" Or lNoOfChannels = "5" Or lNoOfChannels = "6" Or lNoOfChannels = "8") Then
                            lArtistName = GetArtistName(lFile.FullName, lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre)

                            AddRecordToGridView(Path.GetFileNameWithoutExtension(lFile.Name), lExt, lFile.DirectoryName, lArtistName,
                                                lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre,
                                                lSamplingRate, lNoOfChannels, lChannelLayout)

                            lFilesListed += 1

                        ElseIf _5pt1RearsToSLSR And lNoOfChannels = "6" And lChannelLayout <> "L R C LFE Ls Rs" Or
                                _5pt1SidesToBLBR And lNoOfChannels = "6" And lChannelLayout <> "L R C LFE Lb Rb" Then
                            ' And binds tighter than Or, so either layout option qualifies a
                            ' 6-channel file whose layout is not already that option's target. For
                            ' example, with _5pt1RearsToSLSR set, a file reporting L R C LFE Lb Rb
                            ' is listed, while one reporting L R C LFE Ls Rs is skipped.
                            lArtistName = GetArtistName(lFile.FullName, lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre)

                            AddRecordToGridView(Path.GetFileNameWithoutExtension(lFile.Name), lFile.Extension, lFile.DirectoryName, lArtistName,
                                                lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre,
                                                lSamplingRate, lNoOfChannels, lChannelLayout)

                            lFilesListed += 1

                        ElseIf Not _5pt1RearsToSLSR And Not _5pt1SidesToBLBR AndAlso
                            _NO_OF_SOURCE_CHANNELS_TO_FIND = lNoOfChannels Then

                            ' Reached only when neither 5.1 layout option is set; the test is a
                            ' plain string match against the reported channel count.
                            lArtistName = GetArtistName(lFile.FullName, lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre)

                            AddRecordToGridView(Path.GetFileNameWithoutExtension(lFile.Name), lExt, lFile.DirectoryName, lArtistName,
                                                lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre,
                                                lSamplingRate, lNoOfChannels, lChannelLayout)

                            lFilesListed += 1

                        End If
                    End If
                End If
            Next lFile

            ' The folder is recorded once, keyed by full path with its last write time, and only
            ' if this call listed at least one file.
            If lFilesListed > 0 AndAlso Not _FoldersProcessed.ContainsKey(pDirectory.FullName) Then
                _FoldersProcessed.Add(pDirectory.FullName, pDirectory.LastWriteTime)
            End If

            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 file to process (You may add more)"
            Else
                Label1.Text = GridView1.DataRowCount & " files to process (You may add more)"
            End If
            Application.DoEvents()

            ' The message counts only this folder, so it appears even when other folders have
            ' already added rows, unless suppressed.
            If lFilesListed = 0 And Not pSuppressNoMediaFilesMessage Then XtraMessageBox.Show("Folder does Not contain any supported media files or " & vbCrLf &
                                   "contain correct number of channels for selected Remix Option")

        Catch ex As Exception

            ' An exception from GetFiles or any later step ends the scan of this folder's
            ' remaining files. Rows already added are not removed here, and the folder is not
            ' recorded in _FoldersProcessed.
            XtraMessageBox.Show("Error: " & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Reads tags with TagLib for extensions listed in mSupportedTaggingFileMediaTypes and returns
    ''' the first performer; title, album, first album artist and year come back through the ByRef
    ''' arguments. pComments and pGenre are never assigned. Each value stays empty when the
    ''' extension is not listed, the file cannot be opened or the field is missing, and year is
    ''' filled only when greater than zero.
    ''' </summary>
    Private Function GetArtistName(pFullFilePathName As String, ByRef pAlbumName As String, ByRef pTitle As String, ByRef pAlbumArtist As String, ByRef pYear As String, ByRef pComments As String, ByRef pGenre As String) As String

        Dim lExt As String = Path.GetExtension(pFullFilePathName)
        Dim lArtistName As String = ""
        Dim lAlbumName As String = ""
        Dim lTitle As String = ""
        Dim lAlbumArtist As String = ""
        Dim lYear As String = ""
        Dim lComments As String = ""
        Dim lGenre As String = ""

        If mSupportedTaggingFileMediaTypes.Contains(lExt.ToLower) Then
            Try
                ' Using disposes the TagLib file even if a read throws. An exception stops the
                ' remaining reads, but values read before it are still returned, because the copy
                ' to the ByRef arguments happens after the Try.
                Using f As File = File.Create(pFullFilePathName)
                    If f IsNot Nothing Then  ' if the file is Not p tagged file exception is thrown
                        If f.Tag.Title IsNot Nothing Then
                            lTitle = GetString(f.Tag.Title)
                        End If
                        If f.Tag.Album IsNot Nothing Then
                            lAlbumName = GetString(f.Tag.Album)
                        End If
                        If f.Tag.Performers.Length > 0 Then
                            lArtistName = GetString(f.Tag.Performers(0))
                        End If
                        If f.Tag.AlbumArtists.Length > 0 Then
                            lAlbumArtist = GetString(f.Tag.AlbumArtists(0))
                        End If
                        If f.Tag.Year > 0 Then
                            lYear = GetString(GetInt(f.Tag.Year))
                        End If
                        If f.Tag.Comment IsNot Nothing Then
                            Dim ltest = GetString(f.Tag.Comment)
                        End If
                        If f.Tag.Genres IsNot Nothing Then
                            Dim lTest = GetString(f.Tag.Genres(0))
                        End If

                    End If
                End Using

            Catch ex As Exception

            End Try

        End If

        ' All four outputs are overwritten on each call, so values held in the caller's reused
        ' variables from a previous file do not survive.
        pTitle = lTitle
        pAlbumName = lAlbumName
        pAlbumArtist = lAlbumArtist
        pYear = lYear

        Return lArtistName

    End Function

    ''' <summary>
    ''' Adds hand-picked files. The dialog filter depends on the active option, and each file is
    ''' then checked against the channel rules; files that fail are skipped without a message.
    ''' </summary>
    Private Sub btnAddFiles_Click(sender As Object, e As EventArgs) Handles btnAddFiles.Click

        Dim lArtistName As String = ""
        Dim lAlbumName As String = ""
        Dim lTitle As String = ""
        Dim lAlbumArtist As String = ""
        Dim lCategory As String = ""
        Dim lYear As String = ""
        Dim lComments As String = ""
        Dim lGenre As String = ""
        Dim lNoOfChannels As String = ""
        Dim lBitDepth As String = ""
        Dim lSamplingRate As String = ""
        Dim lChannelLayout As String = ""

        If CheckIfRemixOptionSelected() = False Then Exit Sub

        Try

            ' The filter is chosen in this order, so the FLAC-only filter for _DoRemixSpecial or
            ' _ConvertDTSFLACtoPCMFLAC wins even if _RemixMCHtoStereo is also set.
            If _DoRemixSpecial Or _ConvertDTSFLACtoPCMFLAC Then
                XtraAddFilesDialog.Filter = "Music Files (*.flac;)|*.FLAC;"
            ElseIf _RemixMCHtoStereo Then
                XtraAddFilesDialog.Filter = "Music Files (*.flac;*.wav;*.w64;*.dsf;*.m4a;*.mka)|*.FLAC;*.WAV;*.w64;*.DSF;*.M4A;*.MKA"
            ElseIf _5pt1RearsToSLSR Or _5pt1SidesToBLBR Then
                XtraAddFilesDialog.Filter = "Music Files (*.flac;*.wav;*.w64)|*.FLAC;*.WAV;*.w64;"
            Else
                XtraAddFilesDialog.Filter = "Music Files (*.flac;*.wav;*.w64;*.dsf)|*.FLAC;*.WAV;*.w64;*.DSF;"
            End If

            If _LastFolderSelected <> "" AndAlso Directory.Exists(_LastFolderSelected) Then
                XtraAddFilesDialog.InitialDirectory = _LastFolderSelected
            End If

            Dim result As DialogResult = XtraAddFilesDialog.ShowDialog()
            If result = DialogResult.OK Then

                If XtraAddFilesDialog.FileNames.Count > 0 Then
                    ' The remembered folder comes from the folder of FileName and is persisted
                    ' before any file is examined.
                    Dim lDirInfo As New FileInfo(XtraAddFilesDialog.FileName)

                    _LastFolderSelected = lDirInfo.DirectoryName

                    ConfigManager.Write("LastResampleFolder", _LastFolderSelected)

                    ConfigManager.Persist()

                    ' Must come before the GetMediaInfo calls, whose early-exit test reads
                    ' _NO_OF_SOURCE_CHANNELS_TO_FIND.
                    GetNumberOfSourceChannelsToFind()

                    For Each lFilePathName In XtraAddFilesDialog.FileNames

                        Dim lFileInfo As New FileInfo(lFilePathName)

                        GetMediaInfo(lFileInfo, lBitDepth, lSamplingRate, lNoOfChannels, lChannelLayout)

                        ' Unlike folder import, this test does not depend on expert mode and also
                        ' covers _ConvertDTSFLACtoPCMFLAC (2 channels), _RemixPenteo41Channels (6)
                        ' and the quad move options (4). For example, a 2-channel file is accepted
                        ' only when _ConvertDTSFLACtoPCMFLAC is set. There is no fallback to
                        ' _NO_OF_SOURCE_CHANNELS_TO_FIND.
                        If (_AddSilentChannelToQuad And lNoOfChannels = "4") Or
                                (_AddSilentAddCandLFEToQuad And lNoOfChannels = "4") Or
                                (_RemoveSilentCentreChannel And lNoOfChannels = "5") Or
                                (_RemoveCentreAndSubChannels And lNoOfChannels = "6") Or
                                (_AddSilentCto5chFile And lNoOfChannels = "5") Or
                                (_AddSilentLFEto5chFile And lNoOfChannels = "5") Or
                                (_RemixTo5pt1From7pt1 And lNoOfChannels = "8") Or
                                (_InvertChannelPhase And lNoOfChannels = "6") Or
                                (_UserDefinedRemix And lNoOfChannels = _UserDefinedRemixNoOfInputChannels.ToString) Or
                                (_RefreshSilentChannels And (lNoOfChannels = "5" Or lNoOfChannels = "6")) Or
                                (_ConvertDTSFLACtoPCMFLAC And lNoOfChannels = "2") Or
                                (_RemixPenteo41Channels And lNoOfChannels = "6") Or
                                (_MoveQuadChannelsToRear And lNoOfChannels = "4") Or
                                (_QuadRearsToSLSR And lNoOfChannels = "4") Or
                                (_QuadRearsToBLBR And lNoOfChannels = "4") Or
                                (_DoRemixSpecial And (lNoOfChannels = "4" Or lNoOfChannels = "5" Or lNoOfChannels = "6")) Then

                            lArtistName = GetArtistName(lFileInfo.FullName, lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre)

                            AddRecordToGridView(Path.GetFileNameWithoutExtension(lFileInfo.Name), lFileInfo.Extension, lFileInfo.DirectoryName, lArtistName,
                                                lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre,
                                                lSamplingRate, lNoOfChannels, lChannelLayout)

                            ' Each accepted file records its own folder, so files picked from
                            ' several folders add several entries.
                            AddFolderToFoldersProcessed(lFileInfo)

                        ElseIf _RemixMCHtoStereo And (lNoOfChannels = "4" Or lNoOfChannels = "5" Or lNoOfChannels = "6" Or lNoOfChannels = "8") Then

                            lArtistName = GetArtistName(lFileInfo.FullName, lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre)

                            AddRecordToGridView(Path.GetFileNameWithoutExtension(lFileInfo.Name), lFileInfo.Extension, lFileInfo.DirectoryName, lArtistName,
                                                lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre,
                                                lSamplingRate, lNoOfChannels, lChannelLayout)

                            AddFolderToFoldersProcessed(lFileInfo)

                        ElseIf _5pt1RearsToSLSR And lNoOfChannels = "6" And lChannelLayout <> "L R C LFE Ls Rs" Or
                                _5pt1SidesToBLBR And lNoOfChannels = "6" And lChannelLayout <> "L R C LFE Lb Rb" Then

                            ' Same 6-channel layout rule as in ImportFolderFiles: a file already
                            ' in the chosen option's target layout is skipped.
                            lArtistName = GetArtistName(lFileInfo.FullName, lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre)

                            AddRecordToGridView(Path.GetFileNameWithoutExtension(lFileInfo.Name), lFileInfo.Extension, lFileInfo.DirectoryName, lArtistName,
                                                lAlbumName, lTitle, lAlbumArtist, lYear, lComments, lGenre,
                                                lSamplingRate, lNoOfChannels, lChannelLayout)

                            AddFolderToFoldersProcessed(lFileInfo)

                        End If

                    Next lFilePathName

                End If

                ' The label and buttons are refreshed only when the dialog returned OK.
                If GridView1.DataRowCount = 1 Then
                    Label1.Text = "1 file to process (You may add more)"
                Else
                    Label1.Text = GridView1.DataRowCount & " files to process (You may add more)"
                End If

                If GridView1.DataRowCount > 0 Then
                    btnClear.Enabled = True
                    btnRemove.Enabled = True
                    btnConvert.Enabled = True
                End If

            End If

        Catch ex As Exception

            XtraMessageBox.Show("Error: " & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Records the file's folder once, keyed by full path with the folder's last write time; a
    ''' folder already present keeps the time recorded first.
    ''' </summary>
    Private Sub AddFolderToFoldersProcessed(fFile As FileInfo)

        If Not _FoldersProcessed.ContainsKey(fFile.Directory.FullName) Then
            _FoldersProcessed.Add(fFile.Directory.FullName, fFile.Directory.LastWriteTime)
        End If

    End Sub

    ''' <summary>
    ''' Fills bit depth, sampling rate, channel count and channel layout, all as strings, from the
    ''' first stream ffmpegMetadata returns. The outputs are cleared first, so a file with no
    ''' metadata leaves them all empty.
    ''' </summary>
    Private Sub GetMediaInfo(pMusicFile As FileInfo,
                                      Optional ByRef pBitDepth As String = "",
                                      Optional ByRef pSamplingRate As String = "",
                                      Optional ByRef pChannels As String = "",
                                      Optional ByRef pChannelLayout As String = "")

        pBitDepth = ""
        pSamplingRate = ""
        pChannels = ""
        pChannelLayout = ""

        Try

            Dim lFfmpeg As New ffmpegMetadata
            Dim lMetadata = lFfmpeg.GetAudioMetadata(pMusicFile.FullName)

            If lMetadata.Count > 0 Then
                Dim lAudioStreamProperties = lMetadata.First
                ' Channels & "" turns the count into a string, so the comparisons here and in the
                ' callers are string comparisons.
                pChannels = lAudioStreamProperties.Channels & ""
                ' In refresh mode, any count other than 5 or 6 stops here.
                If _RefreshSilentChannels Then
                    If _RefreshSilentChannels And (pChannels <> "5" And pChannels <> "6") Then
                        Exit Sub
                    End If
                Else
                    ' Otherwise it stops early when all of these hold: not (_DoRemixSpecial with a
                    ' count above "3" in string order), target not "Any", not expert mode, and
                    ' count different from target. For example, target "6", a 4-channel file, no
                    ' special and no expert mode exits here. After such an exit only pChannels is
                    ' set; layout, bit depth and sampling rate stay empty.
                    If Not (_DoRemixSpecial And pChannels > "3") AndAlso _NO_OF_SOURCE_CHANNELS_TO_FIND <> "Any" AndAlso Not _EXPERT_MODE And pChannels <> _NO_OF_SOURCE_CHANNELS_TO_FIND Then Exit Sub
                End If
                pChannelLayout = lAudioStreamProperties.ChannelLayoutChannels
                pBitDepth = CStr(lAudioStreamProperties.Bitdepth)
                pSamplingRate = CStr(lAudioStreamProperties.SamplingRate)
                lAudioStreamProperties = Nothing
            End If

        Catch ex As Exception
            ' On failure all outputs are cleared again, so the caller's channel tests see an empty
            ' count, and the message names the file.
            pBitDepth = ""
            pSamplingRate = ""
            pChannels = ""
            pChannelLayout = ""
            XtraMessageBox.Show("Error getting media file codec data: " & pMusicFile.FullName & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the selected grid rows. The DataRows are collected first and deleted afterwards, so
    ''' the whole selection is read before any row changes.
    ''' </summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click

        If GridView1.DataRowCount = 0 Then Exit Sub

        Dim Selected As New ArrayList
        Try
            Dim SB As Integer = 0
            Dim SE As Integer = GridView1.SelectedRowsCount - 1
            For SB = 0 To SE
                ' Negative handles, which GridView uses for group rows, are skipped; each
                ' remaining handle is turned into its DataRow.
                If GridView1.GetSelectedRows()(SB) < 0 Then
                Else

                    Selected.Add(GridView1.GetDataRow(GridView1.GetSelectedRows()(SB)))
                End If
            Next

            ' After the loop SB equals the selected count: for example, 3 selected rows give SE =
            ' 2 and SB = 3. It stays 0 only when nothing was selected, because the For body never
            ' runs.
            If SB = 0 Then
                XtraMessageBox.Show("No files selected. Click on any item to select - Use 'CTRL' or 'SHIFT' keys and 'click' to select multiple items (if required)", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' Also catches a selection made only of group rows, and an exception during collection,
        ' which is swallowed above.
        If Selected.Count = 0 Then Exit Sub

        For I As Integer = 0 To Selected.Count - 1
            CType(Selected(I), DataRow).Delete()
        Next

        ' Only an empty grid disables the buttons and clears _FoldersProcessed; removing some rows
        ' leaves their folders recorded.
        If GridView1.DataRowCount = 0 Then
            btnClear.Enabled = False
            btnRemove.Enabled = False
            btnConvert.Enabled = False
            _FoldersProcessed.Clear()
        End If

        Label1.Text = GridView1.DataRowCount & " files to convert"

    End Sub

End Class
