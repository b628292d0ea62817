' Scans the source folders for media of the selected type, gives each folder that holds media a
' content fingerprint, then saves the results to the database and reloads the grid. btnScan_Click
' drives the run. It resets form state and optionally opens a tracklist CSV writer. It then awaits
' folder discovery into _CurrentQueOfDirectoriesToProcess, the queue that GetFoldersToProcessAsync
' adds to, and awaits media processing before saving and reloading for the media type.
' GetFoldersToProcessAsync walks the tree depth first and queues only folders whose fingerprint
' from GetFoldernMediaFilesHashCode is non-empty. Option Compare Text makes every = and <> string
' test and Select Case here case-insensitive.
Option Compare Text
Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports DevExpress.Diagram.Core
Imports DevExpress.Utils
Imports DevExpress.XtraBars.Alerter
Imports DevExpress.XtraCharts.Native
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports FanartTv
Imports FlacLibSharp
Imports MMHDatabase
Imports VelsaVo
Imports TagLib
Imports TagLib.Id3v2

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Folder Settings"

    Private Async Sub btnScan_Click(sender As Object, e As EventArgs) Handles btnScan.Click
        ' A fresh table throws away the rows of any earlier scan before anything else runs.
        _mdtFolders = New DataTable
        btnExportToExcel.Enabled = False
        btnExportCSV.Enabled = False
        lblDriveSpace.Text = ""
        mFirstDetailViewHandled = False
        ProgressBar1.Visible = False
        lblProgressInfo.Visible = False
        lblCurrentFolder.Visible = False
        mFolderCount = 0
        mTotalSizeRequired = 0
        mNoOfSelectedFolders = 0
        mImportingCSVFile = False
        Dim sCSVFileLocation As String = ""

        ' The tracklist CSV is only produced for the two music modes, and the export folder must
        ' already exist.
        If _ExportSongsToCSV And (mMEDIATYPE_MODE = "Music" Or mMEDIATYPE_MODE = "Music Videos") Then
            Try
                If Not System.IO.Directory.Exists(_CSVExportFolder) Then
                    XtraMessageBox.Show("You have selected the option to 'Export Music Tracks to CSV' but the CSV Export folder does not exist. Please use 'Preferences' to set a new Export folder", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If System.IO.File.Exists(System.IO.Path.Combine(_CSVExportFolder, "MusicTracklog.csv")) Then
                    ' Only an explicit Yes deletes the old file; No or Cancel ends the scan
                    ' without touching it.
                    Dim result As DialogResult = XtraMessageBox.Show("CSV Export file: " & System.IO.Path.Combine(_CSVExportFolder, "MusicTracklog.csv") & " already Exists" & vbNewLine & "Do you want to continue and Overwrite this file?", "Warning", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    If result <> DialogResult.Yes Then
                        XtraMessageBox.Show("You need either disable the 'Create Tracklist CSV' option, rename the existing file Or Overwrite the file to continue")
                        Exit Sub
                    Else
                        System.IO.File.Delete(System.IO.Path.Combine(_CSVExportFolder, "MusicTracklog.csv"))
                    End If
                End If
                sCSVFileLocation = "Tracklist CSV file exported to:" & vbNewLine & System.IO.Path.Combine(_CSVExportFolder, "MusicTracklog.csv")
                mCSVWriter = New CSVWriter()
                ' When the file cannot be created, the writer is cleared and the scan stops here
                ' with no further message.
                If Not mCSVWriter.CreateNewCSVFile(_CSVExportFolder, "MusicTracklog.csv") Then
                    mCSVWriter = Nothing
                    Exit Sub
                End If
                ' Writes the header row; the trailing empty value gives nine columns.
                Call mCSVWriter.UpdateCSVfile("Album Artist", "Artist", "Album", "Title", "Year", "Codec", "Bitrate", "Full File Path", "")
            Catch ex As Exception
                ' Any exception from the existence checks, the delete or the writer creation ends
                ' up here and aborts the scan.
                XtraMessageBox.Show("Error deleting CSV file: " & System.IO.Path.Combine(_CSVExportFolder, "MusicTracklog.csv") & vbNewLine & ex.Message)
                Exit Sub
            End Try
        End If

        ' Each mode sets the CSV file name and the folder-name index as a pair, then configures
        ' the grid for that mode. An empty mode stops the scan, while any other unmatched value
        ' falls through with neither set.
        Select Case mMEDIATYPE_MODE
            Case ""
                XtraMessageBox.Show("No Media Type is Selected", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Case "Music"
                mCSVFileName = "MusicAlbums.csv"
                mCSVFolderNameIndex = 7
                Call SetDataAsMusic()
            Case "Music Videos"
                mCSVFileName = "MusicVideos.csv"
                mCSVFolderNameIndex = 7
                Call SetDataAsMusicVideo()
            Case "Movies"
                mCSVFileName = "Movies.csv"
                mCSVFolderNameIndex = 5
                Call SetDataAsMovies()
            Case "TV Series"
                mCSVFileName = "TVSeries.csv"
                mCSVFolderNameIndex = 5
                Call SetDataAsTVSeries()
        End Select
        ' The mode and hidden-column settings are saved before the scan starts, so they persist
        ' even if the scan is cancelled.
        ConfigManager.Write("SMediaMode", mMEDIATYPE_MODE)
        ConfigManager.Write("FileManagerHidGridCols", _HideGridColumns)
        'Save the XML data to the config file
        ConfigManager.Persist()
        'Hidegrid coloumns as per the XML data from config
        Call HideGridColumns(_HideGridColumns)

        ' Start processing
        Application.DoEvents()
        ' Clears any earlier cancel so that the discovery and processing stages can run.
        mCancelProcessing = False
        btnCancel.Enabled = True

        ' FIRSTLY: Collect directories to process
        lblProgressInfo.Visible = True
        lblProgressInfo.AutoSize = True
        MarqueeProgressBarControl1.Visible = True
        lblProgressInfo.Text = "Preparing: Finding all '" & mMEDIATYPE_MODE & "' media folders..."
        MarqueeProgressBarControl1.Width = lblProgressInfo.Width
        MarqueeProgressBarControl1.Visible = True

        Application.DoEvents()

        ' Start the thread and await it
        _ListOfDirectoriesToProcess = New List(Of clsFolderToProcess)
        ' Discovery fills this queue; it is recreated so that folders from an earlier scan are not
        ' processed again.
        _CurrentQueOfDirectoriesToProcess = New ConcurrentQueue(Of clsFolderToProcess)()
        Await ProcessSourceFolders()
        MarqueeProgressBarControl1.Visible = False

        If Not (CInt(_CurrentQueOfDirectoriesToProcess.IsEmpty) <= 0 And Not mCancelProcessing) Then GoTo BYPASS_PROCESSING_FOLDERS

        ' NEXT STEP - We have all the folders, so now process the media files in each folder and create an Album-level record for display on the grid
        lblProgressInfo.Text = "Found " & _CurrentQueOfDirectoriesToProcess.Count & " folders to process"

        ' The queue is copied into a list in enqueue order, and its count sets the progress
        ' maximum.
        _ListOfDirectoriesToProcess = _CurrentQueOfDirectoriesToProcess.ToList()
        ProgressBar1.Properties.Maximum = _ListOfDirectoriesToProcess.Count
        ProgressBar1.EditValue = 0
        ProgressBar1.Visible = True
        Me.Invalidate()
        ' The short delay lets the form repaint the progress bar before processing starts.
        Await Task.Delay(500)

        Await ProcessMediaSourcesAsync()

BYPASS_PROCESSING_FOLDERS:

        ' The list is still the empty one created before discovery whenever the copy above was
        ' skipped. So this branch reports either a cancellation or a scan that found no media
        ' folders.
        If _ListOfDirectoriesToProcess.Count = 0 Then
            ' Close the CSV Writer (if used)
            If mCSVWriter IsNot Nothing Then
                mCSVWriter.Close()
                mCSVWriter = Nothing
            End If
            If mCancelProcessing Then
                XtraMessageBox.Show("Cancelled By User", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                XtraMessageBox.Show("No Folders were found with Media Files.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Else
            ' Sort the files - There are columns which are 'hidden' which needs to be included to sort correctly. So sort prior to diplaying the data and hidding the appropriate columns
            SetSortOrder(mMEDIATYPE_MODE)

            ProgressBar1.Visible = False
            Application.DoEvents()

            ' Captures the cancel state now, because mCancelProcessing is reset later before the
            ' destination check.
            Dim bProcessWasCancelled = mCancelProcessing
            lblProgressInfo.Text = ""
            lblProgressInfo.AutoSize = False
            ' Close the CSV Writer (if used)
            If mCSVWriter IsNot Nothing Then
                mCSVWriter.Close()
                mCSVWriter = Nothing
            End If

            ' Display the info
            Dim sMsg As String
            If bProcessWasCancelled Then
                sMsg = "Cancelled By User"
            Else
                sMsg = "Completed Loading all Media Files"
            End If

            ' Set the buttons
            If txtDestination.Text.Trim = "" Then
                btnCopy.Enabled = False
                chkShowAlreadyInDestination.Enabled = False
            Else
                chkShowAlreadyInDestination.Enabled = True
                If GridView1.RowCount = 0 Then
                    btnCopy.Enabled = False
                Else
                    btnCopy.Enabled = True
                End If
            End If
            If sCSVFileLocation <> "" Then
                sMsg &= vbNewLine & vbNewLine & sCSVFileLocation
            End If
            btnCancel.Enabled = False

            ' The progress bar is reused for the save stage, with one step per table row.
            ProgressBar1.Properties.Maximum = _mdtFolders.Rows.Count
            ProgressBar1.EditValue = 0
            ProgressBar1.Visible = True
            lblProgressInfo.Visible = True
            Select Case mMEDIATYPE_MODE
                Case "Music"
                    lblProgressInfo.Text = "Saving " & _mdtFolders.Rows.Count & " Albums to database..."
                    Call SaveAlbumsToDatabase()
                    lblProgressInfo.Text = ""
                Case "Music Videos"
                    lblProgressInfo.Text = "Saving " & _mdtFolders.Rows.Count & " Music Videos to database..."
                    Call SaveMusicVideosToDatabase()
                    lblProgressInfo.Text = ""
                Case "Movies"
                    lblProgressInfo.Text = "Saving " & _mdtFolders.Rows.Count & " Movies to database..."
                    Call SaveMoviesToDatabase()
                    lblProgressInfo.Text = ""
                Case "TV Series"
                    lblProgressInfo.Text = "Saving " & _mdtFolders.Rows.Count & " TV Series to database..."
                    Call SaveTVSeriesToDatabase()
                    lblProgressInfo.Text = ""
            End Select

            ' The grid is reloaded from the database after the save, so it shows the stored data
            ' rather than the scan table.
            Call LoadDataFromDatabase(mMEDIATYPE_MODE)

            ProgressBar1.Visible = False
            lblProgressInfo.Visible = False
            If _mdtFolders.Rows.Count > 0 Then

                ' The destination check only runs when the option is on and the destination folder
                ' exists.
                If mShowAlbumsInDestinationFolder And Directory.Exists(txtDestination.Text.Trim) Then

                    ' NEXT STEP - Check if the SOURCE folders exist on the DESTINATION FOLDER
                    mCancelProcessing = False
                    Call CheckIfSourceFoldersExistOnDst()

                End If

                btnRefresh.Visible = True
                btnPrint.Visible = True
                btnExportToExcel.Enabled = True
                btnExportToPDF.Enabled = True
                btnExportCSV.Enabled = True
                Call ResizeColumns()
            Else
                btnRefresh.Visible = False
                btnPrint.Visible = False
            End If

            ' The alert shows the completion or cancel text, plus the CSV path when a tracklist
            ' was written.
            Dim info As New AlertInfo("INFORMATION", sMsg)
            AlertControl1.Show(Me, info)
        End If
    End Sub

    Private Async Function GetFoldersToProcessAsync(pDirectory As DirectoryInfo, Optional pSourceFolder As String = "") As Task(Of Boolean)
        ' Folders with these names are skipped together with their whole subtree. The False result
        ' is the only one that marks a skip.
        If pDirectory.Name = "extrafanart" Or pDirectory.Name = ".actors" Then Return False

        Dim sHashcode As String = Await GetFoldernMediaFilesHashCode(pDirectory)
        ' An empty fingerprint means the folder has no matching media files or hashing failed, so
        ' the folder is not queued but its subfolders are still searched.
        If sHashcode <> "" Then
            Dim newDirectory As New clsFolderToProcess With {.Directory = pDirectory, .Folder = pDirectory.FullName, .SoureFolder = pSourceFolder, .HashCode = sHashcode}
            _CurrentQueOfDirectoriesToProcess.Enqueue(newDirectory)
        End If

        'Adding the sub-sub-folders to current Que
        Try
            ' Subfolders are visited in name order and awaited one at a time, so the queue ends up
            ' in depth-first, name-sorted order.
            For Each subfolder In pDirectory.EnumerateDirectories().OrderBy(Function(x) x.Name)
                ' Hidden folders, system folders and the recycle bin are never descended into.
                If Not subfolder.Attributes.HasFlag(FileAttributes.Hidden) And Not subfolder.Attributes.HasFlag(FileAttributes.System) And subfolder.Name <> "$RECYCLE.BIN" Then
                    Await GetFoldersToProcessAsync(subfolder, pSourceFolder)
                End If
            Next subfolder
        Catch ex As Exception
        End Try

        ' An enumeration error is swallowed, so the remaining subfolders of that folder are
        ' silently skipped, yet the call still returns True.
        Return True
    End Function

    ''' <summary>
    ''' Builds a fingerprint of a folder's media files. It changes whenever a media file's name,
    ''' modification time or size changes, or when a .jpg or .cue file's modification time changes.
    ''' </summary>
    Private Async Function GetFoldernMediaFilesHashCode(pDirectory As DirectoryInfo) As Task(Of String)

        Dim iFileCount As Integer = 0
        Dim tmpListOfMediaFiles As New List(Of String)
        Dim sJPGfiles As String = ""

        Try
            ' Get a list of the music files
            For Each FI As FileInfo In pDirectory.EnumerateFiles("*.*").OrderBy(Function(x) x.Name)
                With FI
                    ' A media file contributes its name, timestamp and size. For example, a
                    ' 1234567-byte file is formatted with "n" as "1,234,567.00".
                    If .Extension <> "" AndAlso mFileMediaTypesToDisplay.Contains(.Extension, StringComparison.CurrentCultureIgnoreCase) Then
                        iFileCount += 1
                        tmpListOfMediaFiles.Add(.Name & .LastWriteTime.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture) & (.Length).ToString("n", CultureInfo.InvariantCulture))
                    ' Cover images and cue sheets contribute only their modification times, which
                    ' are concatenated in name order.
                    ElseIf .Extension.Equals(".jpg", StringComparison.OrdinalIgnoreCase) Or FI.Extension.Equals(".cue", StringComparison.OrdinalIgnoreCase) Then
                        sJPGfiles &= .LastWriteTime.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture)
                    End If
                End With
            Next

            ' A folder with no matching media files gets an empty fingerprint, and the caller does
            ' not queue it.
            If tmpListOfMediaFiles.Count = 0 Then Return ""

            Dim sbFinalCheckSum As New StringBuilder()
            Dim sbJoinedCheckSums As New StringBuilder()

            If tmpListOfMediaFiles.Count = 1 Then
                ' With a single media file, its key plus the image timestamps is hashed once and
                ' returned directly.
                Dim hashBytes = SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(tmpListOfMediaFiles.First & sJPGfiles))
                Await Task.Delay(1) ' allow multi-threading                  
                Return BytesToStringConverted(hashBytes)
            ElseIf tmpListOfMediaFiles.Count > 1 Then
                iFileCount = 0
                ' Add the JPG files in the folder name
                tmpListOfMediaFiles(0) = tmpListOfMediaFiles(0) & sJPGfiles
                For Each s In tmpListOfMediaFiles
                    iFileCount += 1
                    sbJoinedCheckSums.Append(s)
                    ' Keys are hashed in groups of 12 and the digests are concatenated.
                    If iFileCount = 12 Then
                        Dim hashBytes = SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(sbJoinedCheckSums.ToString))
                        sbFinalCheckSum.Append(BytesToStringConverted(hashBytes))
                        sbJoinedCheckSums.Clear()
                        iFileCount = 0
                    End If
                Next
                ' Hashes the leftover keys when the count is not a multiple of 12. For example, 30
                ' files give groups of 12, 12 and 6, so three digests.
                If iFileCount > 0 Then
                    Dim hashBytes = SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(sbJoinedCheckSums.ToString))
                    sbFinalCheckSum.Append(BytesToStringConverted(hashBytes))
                End If
            End If

            ' More than one group digest means the joined string is longer than 40 characters, so
            ' the digests are hashed again into one. With 2 to 12 files there is a single group,
            ' so its digest of exactly 40 characters is returned as is.
            If sbFinalCheckSum.ToString.Length > 40 Then
                ' If there are lots of files we end up with many digests, so just re-calculate a new digest for the digests already created
                Dim hashBytes = SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(sbFinalCheckSum.ToString))
                Return BytesToStringConverted(hashBytes)
            ElseIf sbFinalCheckSum.Length = 40 Then
                Return sbFinalCheckSum.ToString
            End If

            Return "" ' Something failed

        Catch ex As Exception
            ' Any I/O or hashing exception yields an empty fingerprint, so the folder is not
            ' queued.
            Return "" ' Something failed
        End Try

    End Function
#End Region

End Class
