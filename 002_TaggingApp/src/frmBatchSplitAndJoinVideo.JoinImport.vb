' Builds the list of video files to be joined in the batch split-and-join form and supplies
' helpers that the merge step uses. Files come from a single folder, from a whole folder tree, or
' from a multi-file pick. In each case every file is probed for its chapter count and codec
' description and added as a row to mdtFiles through AddJoinFilesToGridvieww. The shared flag
' mStopProcessing is set by the Stop button and checked during the recursive scan, and
' Application.DoEvents calls let that click get through mid-scan. The other helpers check free
' drive space, write a quoted file list, write a chapter XML file with cumulative start times, and
' marshal merge progress onto the progress bar.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports VelsaVo

Partial Public Class frmBatchSplitAndJoinVideo
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Properties"

#End Region

#Region " Form Events"

    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        ' The flag is set before cancelling so that a folder scan in progress also stops at its
        ' next check, even when no merge object exists.
        mStopProcessing = True
        Try
            If Not objRunMKVMergeWithProgress Is Nothing Then
                ' Any exception from cancelling is swallowed, so the Stop click never raises an
                ' error dialog.
                objRunMKVMergeWithProgress.CancelProcess()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The rows are collected in full before any deletion, so that removing a row cannot shift the
    ''' handles that are still to be read.
    ''' </summary>
    Private Sub RemoveSelectedRows()
        '----------------------------------------------------------------------------------------------------------------------------------
        'Purpose - To remove the selected row(s) from the Gridview Control

        'Parameters: 
        '           None
        'Returns:
        '           None
        '----------------------------------------------------------------------------------------------------------------------------------

        Dim objSelectedDataRow As DataRow
        ' Holds DataRow objects rather than row handles, because handles change as rows are
        ' deleted.
        Dim mSelectedDataRowList As New ArrayList
        Dim i As Integer

        'Exit if there are no more rows to process
        If GridView1.DataRowCount = 0 Then Exit Sub

        'Get the List of DataRows to be Removed
        For i = 0 To GridView1.SelectedRowsCount - 1
            ' Negative handles belong to group rows in the grid, which have no DataRow behind
            ' them, so they are skipped.
            If GridView1.GetSelectedRows()(i) >= 0 Then
                objSelectedDataRow = GridView1.GetDataRow(GridView1.GetSelectedRows()(i))
                mSelectedDataRowList.Add(objSelectedDataRow)
            End If
        Next
        'If no rows identified exit
        If i = 0 Then
            ' After the loop, i equals SelectedRowsCount, so this message shows only when nothing
            ' at all was selected.
            XtraMessageBox.Show("No records selected. Click on any item to select - Use 'CTRL' or 'SHIFT' keys and 'click' to select multiple items (if required)", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Try
            'Remove all the identified DataRows
            GridView1.BeginUpdate()
            For i = 0 To mSelectedDataRowList.Count - 1
                ' Delete marks each row as deleted in its DataTable, which takes it out of the
                ' grid's row count.
                DirectCast(mSelectedDataRowList(i), DataRow).Delete()
            Next
        Finally
            ' EndUpdate sits in Finally so the grid is redrawn even if a Delete throws.
            GridView1.EndUpdate()
        End Try

    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        RemoveSelectedRows()
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        'Exit if there are no more rows to process
        If GridView1.DataRowCount = 0 Then Exit Sub
        Try
            GridView1.BeginUpdate()
            ' Selecting every row and deleting the selection clears the grid in one batched
            ' update.
            GridView1.SelectAll()
            GridView1.DeleteSelectedRows()
        Finally
            GridView1.EndUpdate()
        End Try
        If GridView1.DataRowCount = 0 Then
            ' Buttons are disabled only when the grid is really empty, so a partial failure leaves
            ' them usable.
            btnClear.Enabled = False
            btnRemove.Enabled = False
            btnConvert.Enabled = False
        End If
        ' The counter is refreshed even when rows remain.
        Label1.Text = GridView1.DataRowCount & " files"

    End Sub

#End Region

#Region " Private Functions"

    ''' <summary>
    ''' Walks the tree depth first: the current folder's files are imported before any subfolder, so
    ''' rows come out in parent-then-child order.
    ''' </summary>
    Private Sub ProcessDirectoryTree(pDirectory As IO.DirectoryInfo)
        ' Checked on every recursion, so once Stop is clicked no further folder in the tree is
        ' imported.
        If mStopProcessing Then Exit Sub
        ' True suppresses the no-media-files message, because many folders in a tree are expected
        ' to hold no media.
        ImportFolderFiles(pDirectory, True)

        Try
            For Each mSubDir As IO.DirectoryInfo In pDirectory.GetDirectories
                ' Hidden and system folders and the recycle bin are skipped together with their
                ' whole subtrees.
                If (mSubDir.Attributes And (IO.FileAttributes.Hidden Or IO.FileAttributes.System)) = 0 And mSubDir.Name <> "$RECYCLE.BIN" Then
                    ProcessDirectoryTree(mSubDir)
                End If
                ' Lets the UI process events between subfolders, which is how a Stop click reaches
                ' mStopProcessing during a long scan.
                Application.DoEvents()
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on _MODE; a value other than "Split" or "Join" imports nothing.
    ''' </summary>
    Private Sub ImportFolderFiles(pDirectory As IO.DirectoryInfo, Optional pSuppressNoMediaFilesMessage As Boolean = False)

        Select Case _MODE
            Case "Split"

                ImportSplitFolderFiles(pDirectory, pSuppressNoMediaFilesMessage)

            Case "Join"

                ImportJoinFolderFiles(pDirectory, pSuppressNoMediaFilesMessage)

        End Select

    End Sub

    ''' <summary>
    ''' Returns the chapter count as the difference between the Menu stream's end and begin
    ''' positions, e.g. begin 10 and end 15 give 5; no Menu entry, or any read or conversion
    ''' failure, gives 0.
    ''' </summary>
    Private Function GetNumberOfChapters(pFilePath As String) As Integer
        Dim mBeginPos As Integer
        Try
            Using objMediaInfoProperties As New MediaInfo(pFilePath)
                ' An empty begin position means the file has no chapter menu, so CInt is never run
                ' on an empty value.
                If objMediaInfoProperties.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name) = "" Then Return 0
                mBeginPos = CInt(objMediaInfoProperties.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name))
                Return CInt(objMediaInfoProperties.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name)) - mBeginPos
            End Using
        Catch ex As Exception
        End Try
        Return 0
    End Function

#End Region

#Region " Import Join Files"

    ''' <summary>
    ''' Imports one chosen folder only, without its subfolders, and updates the labels and buttons
    ''' from the grid afterwards.
    ''' </summary>
    Private Sub AddJoinFolderFiles()
        Try
            XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
            If _LastJoinFolderSelected <> "" Then
                ' A remembered folder is reused only if it still exists, so the dialog never opens
                ' on a deleted path.
                If IO.Directory.Exists(_LastJoinFolderSelected) Then XtraFolderBrowserDialog1.SelectedPath = _LastJoinFolderSelected
            End If
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                Dim objDirectory As New IO.DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                'Set the readonly values of the last folder and file directories used
                _LastJoinFolderSelected = objDirectory.FullName

                'Persist values
                ConfigManager.Write("LastBatchJoinFolder", _LastJoinFolderSelected)
                ' Writing and then persisting saves the chosen folder for the next session as well
                ' as this one.
                ConfigManager.Persist()

                ImportJoinFolderFiles(objDirectory)

            End If

            ' The wording for a single file tells the user that at least one more file is needed
            ' to merge.
            If GridView1.DataRowCount = 1 Then Label1.Text = "1 file to process (You must add another folder or more individual files)" Else Label1.Text = GridView1.DataRowCount & " files to process (You can add another folder or more files)"
            If GridView1.DataRowCount() > 0 Then
                btnClear.Enabled = True
                btnRemove.Enabled = True
                btnConvert.Enabled = True
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Filters a folder's files to the supported video extensions in natural name order, so "2.mkv"
    ''' sorts before "10.mkv", then adds each one as a row flagged against the folder's first file.
    ''' </summary>
    Private Sub ImportJoinFolderFiles(pDirectory As IO.DirectoryInfo, Optional pSuppressNoMediaFilesMessage As Boolean = False)
        Try
            Dim i As Integer = 0
            Dim mNoOfChapters As Integer = 0
            Dim mWarning As String = ""
            Dim mFolderName As String = pDirectory.Name
            Dim mMedia As String = ""
            Dim mVideo As String = ""

            Dim objListOFMediaFilesInFolder As New List(Of IO.FileInfo)
            Dim mExtension As String
            ' Natural ordering matters because the rows' order is the order the files are later
            ' joined in.
            For Each mfileInfoIn As IO.FileInfo In pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name)
                mExtension = mfileInfoIn.Extension
                ' Extensions are compared in lower case, so ".MKV" and ".mkv" match alike; files
                ' with no extension are skipped.
                If mExtension <> "" AndAlso mSupportedVideoFileTypesForProcessing.Contains(mExtension.ToLower) Then
                    objListOFMediaFilesInFolder.Add(mfileInfoIn)
                End If
            Next

            Dim objDictionaryOfMediaCodecs As New Dictionary(Of String, String)
            Dim mKey As String
            ' A folder with one file is skipped whatever the setting, because one file cannot be
            ' joined; _LoadingSubFolders only decides whether the warning shows. Zero files fall
            ' into Case Else, add no rows and just refresh the label.
            Select Case objListOFMediaFilesInFolder.Count
                Case 1
                    'No Point in showing a folder with a single file
                    'Only allows when subfolders are being loaded
                    If Not _LoadingSubFolders Then
                        mWarning = "Only 1 file in folder - MMH cannot Merge files"
                        XtraMessageBox.Show(mWarning, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    Exit Sub
                Case Else
                    ' Checked once per folder, so a stop request ends the scan before this
                    ' folder's files are probed.
                    If mStopProcessing Then Exit Sub

                    'Process Media Files in Folder
                    For Each mMediaFileInFolder As IO.FileInfo In objListOFMediaFilesInFolder
                        ' Reset for each file, so a warning applies only to the file that raised
                        ' it.
                        mWarning = ""
                        'Check if mkv file has chapters (Only applicabkle to MKV files)
                        mNoOfChapters = GetNumberOfChapters(mMediaFileInFolder.FullName)

                        ' GetMediaInfo2 returns the audio description and fills mVideo by
                        ' reference; both make up the codec key below.
                        mMedia = GetMediaInfo2(mMediaFileInFolder, mVideo, "", "", "", "", "")

                        ' The key joins video and audio descriptions, e.g. "HEVC|AAC", so a file
                        ' matches only if both agree.
                        mKey = mVideo.Trim & "|" & mMedia.Trim

                        If objDictionaryOfMediaCodecs.Count = 0 Then
                            ' Only the first file's key is ever stored, so each later file is
                            ' compared against the first file, not against its neighbour.
                            objDictionaryOfMediaCodecs.Add(mKey, mKey)
                        Else
                            If Not objDictionaryOfMediaCodecs.ContainsKey(mKey) Then
                                ' A mismatched file is still added to the grid, but with a
                                ' warning, so the user can see and remove it.
                                mWarning = "Codec does not match - cannot merge"
                            End If
                        End If

                        Application.DoEvents()
                        ' Every row from this folder gets the same folder name and file count, and
                        ' the grid groups rows on those.
                        AddJoinFilesToGridvieww(pDirectory.FullName, mFolderName, objListOFMediaFilesInFolder.Count, mWarning, mMediaFileInFolder.Name, mNoOfChapters, mVideo, mMedia)
                        Application.DoEvents()

                        ' This relies on the row just added being the last row of the table.
                        ' Column 8 gets the error icon.
                        If mWarning <> "" Then mdtFiles.Rows(mdtFiles.Rows.Count - 1).SetColumnError(8, "Error")
                        ' This counter is not read after the loop.
                        i += 1
                    Next
            End Select

            ' Shows the grid's total, which may include rows from earlier imports, not just this
            ' folder's rows.
            If GridView1.DataRowCount = 1 Then Label1.Text = "1 file to process (You must add more to merge)" Else Label1.Text = GridView1.DataRowCount & " files to process (You may add more)"

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Scans a chosen folder and all its subfolders, with the Stop button and a marquee bar active
    ''' while the scan runs.
    ''' </summary>
    Private Sub AddJoinSubFolderFiles()
        ' Cleared first so that a stop from an earlier run does not end this scan at once.
        mStopProcessing = False
        Try
            XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            ' GetInitialDirectory decides the start folder from the remembered one before the
            ' dialog opens.
            _LastJoinFolderSelected = modUtils.GetInitialDirectory(_LastJoinFolderSelected)
            If _LastJoinFolderSelected <> "" Then XtraFolderBrowserDialog1.SelectedPath = _LastJoinFolderSelected
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                If XtraFolderBrowserDialog1.SelectedPath = "" Then
                    ' An empty selection returns before any setting is saved or any scan starts.
                    Exit Sub
                End If
                Dim objDirectory As New IO.DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                'Set the readonly values of the last folder and file directories used
                _LastJoinFolderSelected = objDirectory.FullName
                'Persist values
                ConfigManager.Write("LastBatchJoinFolder", _LastJoinFolderSelected)
                ConfigManager.Persist()

                btnStop.Enabled = True
                MarqueeProgressBarControl1.Visible = True

                ' Runs on the UI thread; the DoEvents calls inside the scan keep the form
                ' responsive and let the Stop click through.
                ProcessDirectoryTree(objDirectory)

                MarqueeProgressBarControl1.Visible = False

            End If
            ' Reached on OK and Cancel alike, so Stop is never left enabled after the dialog
            ' closes.
            btnStop.Enabled = False
            ' The flag is still set here only if Stop was clicked, since it was cleared at the
            ' start of this method.
            If mStopProcessing Then
                Label1.Text = "Stopped by User"
                XtraMessageBox.Show("Stopped by User")
            End If
            If GridView1.DataRowCount = 1 Then Label1.Text = "1 file to process (You can add another folder or individual files)" Else Label1.Text = GridView1.DataRowCount & " files to process (You can add another folder or individual files)"
            If GridView1.DataRowCount() > 0 Then
                btnClear.Enabled = True
                btnRemove.Enabled = True
                btnConvert.Enabled = True
            End If
        Catch ex As Exception
            ' The marquee is hidden on error too, because the normal hiding step was skipped.
            MarqueeProgressBarControl1.Visible = False
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds files picked one by one; unlike a folder import it does no codec comparison, so these
    ''' rows never carry a warning.
    ''' </summary>
    Private Sub AddJoinFiles()
        Dim mNoOfChapters As Integer = 0
        Dim mWarning As String = ""

        Try
            'Load Accepted File Types
            XtraAddFilesDialog.Filter = "Video/Audio Files (*.MKV;*MKA;*.MP4;*.M4A)|*.MKV;*MKA;*.MP4;*.M4A"
            If _LastJoinFolderSelected <> "" Then
                If IO.Directory.Exists(_LastJoinFolderSelected) Then XtraAddFilesDialog.InitialDirectory = _LastJoinFolderSelected
            End If

            ' Cancelling the dialog leaves the grid, the labels and the buttons unchanged.
            If XtraAddFilesDialog.ShowDialog <> DialogResult.OK Then Exit Sub

            'Only continue if a file was selected
            If XtraAddFilesDialog.FileNames.Count > 0 Then

                'set the default file location for the next execution
                Dim objFileInfoIn As New IO.FileInfo(XtraAddFilesDialog.FileName)
                ' The remembered folder is taken from the first selected file only, even when
                ' files come from several folders.
                _LastJoinFolderSelected = objFileInfoIn.DirectoryName
                ConfigManager.Write("LastBatchJoinFolder", _LastJoinFolderSelected)
                ConfigManager.Persist()

                'Collect Selected Video/Audio files
                Dim objFilesToMerge As New List(Of IO.FileInfo)
                Dim objFileInfoOut As IO.FileInfo
                For Each mFileName As String In XtraAddFilesDialog.FileNames
                    objFileInfoOut = New IO.FileInfo(mFileName)
                    ' Each selected path becomes a FileInfo so the chapter and codec probes can
                    ' work on it directly.
                    objFilesToMerge.Add((objFileInfoOut))
                Next
                ' Each row's file count is the size of the whole selection, while its folder name
                ' is the file's own folder, so the group text can show a count that differs from
                ' that folder's rows.
                Dim iRecordsToProcess As Integer = objFilesToMerge.Count
                'Load MediaFiles
                Dim mMedia As String = ""
                Dim mVideo As String = ""
                For Each objFileInfo As IO.FileInfo In objFilesToMerge
                    mNoOfChapters = GetNumberOfChapters(objFileInfo.FullName)

                    ' mVideo is passed by reference and overwritten for each file before the row
                    ' is added.
                    mMedia = GetMediaInfo2(objFileInfo, mVideo, "", "", "", "", "")

                    Application.DoEvents()
                    AddJoinFilesToGridvieww(objFileInfo.Directory.FullName, objFileInfo.Directory.Name, iRecordsToProcess, mWarning, objFileInfo.Name, mNoOfChapters, mVideo, mMedia)
                    Application.DoEvents()

                Next

            End If

            ' Counts the grid's total rows, including rows that were there before this pick.
            If GridView1.DataRowCount = 1 Then Label1.Text = "1 file to process (You may add more)" Else Label1.Text = GridView1.DataRowCount & " files to process (You may add more)"
            If GridView1.DataRowCount() > 0 Then
                btnClear.Enabled = True
                btnRemove.Enabled = True
                btnConvert.Enabled = True
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one row to mdtFiles; GroupName joins folder and count, e.g. "Disc1" and 3 give
    ''' "Disc1 (No. of files: 3)".
    ''' </summary>
    Private Sub AddJoinFilesToGridvieww(pFullFolderName As String, pFolderName As String, pNoOfFiles As Integer, pWarning As String, pMediaFileName As String, pNoOfChapters As Integer, pVideo As String, pAudio As String)
        Dim objNewRow As DataRow = mdtFiles.NewRow
        Try
            objNewRow("GroupName") = pFolderName & " (No. of files: " & pNoOfFiles & ")"
            objNewRow("SourceFolder") = pFullFolderName
            objNewRow("FolderName") = pFolderName
            objNewRow("NoOfFiles") = pNoOfFiles
            objNewRow("Warning") = pWarning
            objNewRow("MediaFileName") = pMediaFileName
            objNewRow("NoOfChapters") = pNoOfChapters
            objNewRow("Video") = pVideo
            objNewRow("Audio") = pAudio
            ' The row is added last, so a failed column assignment leaves the table unchanged and
            ' only shows an error.
            mdtFiles.Rows.Add(objNewRow)
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds up the byte sizes of all listed files and asks modUtils.CheckIsEnoughDriveSpace whether
    ''' the first file's folder can hold that many bytes.
    ''' </summary>
    Private Function CheckIfMergedMKVwillFitInSpareDiscSpace(pFolderFilesToProcess As List(Of String)) As Boolean
        'Will calcuate if the current drive has sufficient disc space to create the new mkv file
        Dim mTotalFileLength As Long = 0
        Dim mSourceDrive As String = ""
        Dim i As Integer = 1
        Dim mMKVanmeName As String
        For Each mFileName As String In pFolderFilesToProcess
            ' Entries may have a "FLAC|" prefix and a "|" followed by more text; only the part
            ' before the first "|" is treated as the file path, e.g. "FLAC|a.mkv|x" becomes
            ' "a.mkv".
            mMKVanmeName = mFileName.Replace("FLAC|", "")
            If mMKVanmeName.Contains("|") Then
                mMKVanmeName = mMKVanmeName.Split("|")(0)
            End If
            Dim mMKVFileDetails As New IO.FileInfo(mMKVanmeName)
            ' Only the first entry sets the target folder, so all sizes are checked against that
            ' one location.
            If i = 1 Then mSourceDrive = mMKVFileDetails.Directory.FullName
            mTotalFileLength += mMKVFileDetails.Length
            i += 1
        Next

        If modUtils.CheckIsEnoughDriveSpace(mTotalFileLength, mSourceDrive, False) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Rewrites pFileName from scratch with one line per file in the form file '&lt;path&gt;'.
    ''' </summary>
    Private Sub WriteTracksToTxtFile(pFileName As String, pListOfFilesToMerge As List(Of String))
        Try
            'Check if it already exists and if true delete and recreate
            If IO.File.Exists(pFileName) Then IO.File.Delete(pFileName)
            Using objStreamWriter As IO.StreamWriter = IO.File.AppendText(pFileName)
                'This allows to add

                'If the file is present start writing to it
                If IO.File.Exists(pFileName) Then
                    For Each mFileNameToBeAddedToTextFile As String In pListOfFilesToMerge
                        ' Each embedded single quote becomes '\'' so it closes the quoted name,
                        ' adds an escaped quote and reopens it, e.g. O'Neil.mkv is written as file
                        ' 'O'\''Neil.mkv'.
                        objStreamWriter.WriteLine("file '" & Replace(mFileNameToBeAddedToTextFile, "'", "'\''") & "'")
                    Next
                End If
            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error writing: " & pFileName & " file - " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes chapter XML with one chapter per source file, each starting where the files before it
    ''' end in total, and returns False if the old file cannot be deleted or the write fails.
    ''' </summary>
    Private Function CreateTemporaryMKVChapterFile(pChapterFileName As String, pListOfFilesToMerge As List(Of String)) As Boolean
        Try
            'Check if it already exists and if true delete and recreate
            If IO.File.Exists(pChapterFileName) Then IO.File.Delete(pChapterFileName)
        Catch ex As Exception
            XtraMessageBox.Show("Can Not Delete the temporary Chapter file: " & pChapterFileName & " - " & ex.Message)
            ' Returning here keeps a stale chapter file from being appended to.
            Return False
        End Try

        'Chapter File
        Dim mDurationSoFarInMilliSeconds As Integer = 0
        Dim mStartConversionTime As String
        Dim mFileInfoOut As IO.FileInfo
        Dim mChapterTitle As String
        Try
            Using objStreamWriterForFilesListFile As IO.StreamWriter = IO.File.AppendText(pChapterFileName)
                'This allows to add

                'If the file is present start writing to it
                If IO.File.Exists(pChapterFileName) Then
                    objStreamWriterForFilesListFile.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
                    objStreamWriterForFilesListFile.WriteLine(" <Chapters>")
                    objStreamWriterForFilesListFile.WriteLine("   <EditionEntry>")
                    For Each mSourceFile As String In pListOfFilesToMerge
                        ' Each file's duration is read before its chapter line is written but
                        ' added to the running total only after, so each chapter starts at the sum
                        ' of the earlier durations.
                        Dim mMediaFileDurationMilliSeconds As Long = modUtils.GetMediaFileDurationInMllliSeconds(mSourceFile)
                        'Append 0 to start time (Not sure if this required) 
                        mStartConversionTime = ConvertSecondstoFormattedString(mDurationSoFarInMilliSeconds)
                        ' Makes sure the start time always has a fractional part in the written
                        ' value.
                        If Not mStartConversionTime.Contains(".") Then mStartConversionTime &= ".000"

                        mFileInfoOut = New IO.FileInfo(mSourceFile)
                        ' The title is the file name without its extension, passed through
                        ' RemoveLeadingNumbers, e.g. track numbering before the name is meant to
                        ' be removed.
                        mChapterTitle = modUtils.RemoveLeadingNumbers(mFileInfoOut.Name.Replace(mFileInfoOut.Extension, ""))

                        objStreamWriterForFilesListFile.WriteLine("    <ChapterAtom>")
                        objStreamWriterForFilesListFile.WriteLine("      <ChapterTimeStart>" & mStartConversionTime & "</ChapterTimeStart>")
                        objStreamWriterForFilesListFile.WriteLine("      <ChapterDisplay>")
                        ' Escape keeps characters such as & or < in a file name from breaking the
                        ' XML.
                        objStreamWriterForFilesListFile.WriteLine("       <ChapterString>" & System.Security.SecurityElement.Escape(mChapterTitle) & "</ChapterString>")
                        objStreamWriterForFilesListFile.WriteLine("       <ChapterLanguage>eng</ChapterLanguage>")
                        objStreamWriterForFilesListFile.WriteLine("      </ChapterDisplay>")
                        objStreamWriterForFilesListFile.WriteLine("    </ChapterAtom>")

                        ' Worked example: files of 90,500 ms and 120,000 ms give starts
                        ' 00:00:00.000 and 00:01:30.500.
                        mDurationSoFarInMilliSeconds += mMediaFileDurationMilliSeconds

                    Next
                    objStreamWriterForFilesListFile.WriteLine("   </EditionEntry>")
                    objStreamWriterForFilesListFile.WriteLine(" </Chapters>")

                End If

            End Using

            ' Lets the UI process pending events before the merge goes on.
            Application.DoEvents()
            Return True

        Catch ex As Exception
            XtraMessageBox.Show("Error writing temporay Chapter file: " & pChapterFileName & " - " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The argument is read as milliseconds: 90,500 gives hours 0, so the result is "00:01:30.500".
    ''' </summary>
    Private Function ConvertSecondstoFormattedString(pSeconds As Long) As String
        Try
            Dim ts As TimeSpan = TimeSpan.FromMilliseconds(pSeconds)
            If ts.Hours > 0 Then
                'The Time span hours needs to be padded out just in case it exceeds 99 
                Return ts.Hours.ToString.PadLeft(2, "0") & ":" & ts.Minutes.ToString.PadLeft(2, "0") & ":" & ts.Seconds.ToString.PadLeft(2, "0") & "." & ts.Milliseconds.ToString.PadLeft(3, "0")
            End If
            ' Below one hour the hours field is the fixed text "00:", so the format matches the
            ' padded form above.
            Return "00:" & ts.Minutes.ToString.PadLeft(2, "0") & ":" & ts.Seconds.ToString.PadLeft(2, "0") & "." & ts.Milliseconds.ToString.PadLeft(3, "0")
        Catch ex As Exception
            Return "00:00:000"
        End Try

    End Function

    ''' <summary>
    ''' Invoke runs the update on the thread that owns the progress bar, so this handler can be
    ''' raised from the merge's worker thread.
    ''' </summary>
    Private Sub objRunMKVMergeWithProgress_ProgressChanged(pProgress As Integer) Handles objRunMKVMergeWithProgress.ProgressChanged
        Try
            'Shows the progress percentage of the file conversion 
            ProgressBarMKVMerge.Invoke(New Action(Sub()
                                                      ProgressBarMKVMerge.Position = pProgress
                                                      ProgressBarMKVMerge.Refresh()
                                                  End Sub))
            '*****************************************************
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same marshalling as the merge progress handler, driving the same bar from
    ''' conversion events.
    ''' </summary>
    Private Sub _Conversion_Progress(sInfo As Integer) Handles _Conversion.Progress
        Try
            'Shows the progress percentage of the file conversion 
            ProgressBarMKVMerge.Invoke(New Action(Sub()
                                                      ProgressBarMKVMerge.Position = sInfo
                                                      ProgressBarMKVMerge.Refresh()
                                                  End Sub))
            '*****************************************************
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the end position is more than one past the begin position, e.g. begin
    ''' 10 and end 11 give False, so a file with one chapter entry counts as having none.
    ''' </summary>
    Private Function DoesMKVHaveChapters(pFilePath As String) As Boolean
        Dim mBeginPos As Integer
        Try
            Using objMediaInfoProperties As New MediaInfo(pFilePath)
                ' A file with no chapter menu returns False before any conversion is tried.
                If objMediaInfoProperties.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name) = "" Then Return False
                mBeginPos = CInt(objMediaInfoProperties.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name))
                If CInt(objMediaInfoProperties.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name)) - mBeginPos > 1 Then Return True
            End Using
        Catch ex As Exception
        End Try
        ' Also reached on any read or conversion error.
        Return False
    End Function

#End Region

End Class
