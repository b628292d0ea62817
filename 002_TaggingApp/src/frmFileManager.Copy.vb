' Copies the media folders selected in the grid to a destination folder and records each folder's
' outcome in the row's Copied column. btnCopy_Click checks the inputs and gathers the selected
' data rows. It then awaits CopyFolders for each row in turn. CopyFolders copies the parent folder
' first, then either walks the tree itself through CopyDirectory and CopyFile or hands the work to
' robocopy. The shared mCancelProcessing flag is checked between folders and between files, so a
' stop takes effect at the next check rather than mid-file.
Option Compare Text

Imports System.IO
Imports VelsaVo
Imports DevExpress.XtraEditors

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    Private Async Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        ' Copy Files

        Dim pCopying As Integer = 0

        If Me.txtDestination.Text.Trim = "" Then
            DevExpress.XtraEditors.XtraMessageBox.Show("You must set a Destination Folder", "Error", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' _mdtFolders is the table a source scan fills; an empty table means there is nothing to
        ' choose from.
        If Me._mdtFolders.Rows.Count = 0 Then
            DevExpress.XtraEditors.XtraMessageBox.Show("You must Scan a Source before Copying", "Error", MessageBoxButtons.OK)
            Exit Sub
        End If

        If Me.GridView1.RowCount = 0 Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Your Grid contains no data", "Error", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' Get No of Selected Rows
        Me.lblProgressInfo.Visible = True
        Me.lblProgressInfo.Text = "Checking..."
        Dim pFoldersToCopy As New ArrayList

        ' Selected row handles below zero are group rows in the grid and are skipped. Each data
        ' row kept is marked Pending before any copying starts.
        For x As Integer = 0 To Me.GridView1.SelectedRowsCount - 1
            If Me.GridView1.GetSelectedRows(x) >= 0 Then
                If Not Me.GridView1.IsGroupRow(x) Then
                    pFoldersToCopy.Add(Me.GridView1.GetDataRow(Me.GridView1.GetSelectedRows(x)))
                    CType(pFoldersToCopy(pFoldersToCopy.Count - 1), DataRow)("Copied") = "Pending"
                End If
            End If
        Next
        ' This count sets both the progress bar maximum and the "n of m" label.
        Me.mNoOfSelectedFolders = pFoldersToCopy.Count
        Me.lblProgressInfo.Text = ""

        If Me.mNoOfSelectedFolders = 0 Then
            DevExpress.XtraEditors.XtraMessageBox.Show("You must Select at least one media folder to Copy", "Error", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' The flag is cleared here so that a cancel from an earlier run does not stop this one.
        Me.mCancelProcessing = False
        Me.mImportingCSVFile = False
        Me.ProgressBar1.Visible = True
        Me.lblProgressInfo.Visible = True
        Me.lblCurrentFolder.Visible = True
        Me.ProgressBar1.EditValue = 0
        Me.ProgressBar1.Properties.Maximum = Me.mNoOfSelectedFolders
        Me.btnCancel.Enabled = True
        Dim pSuccessCount As Integer = 0
        pCopying = 0

        For X As Integer = 0 To pFoldersToCopy.Count - 1
            Dim itmRow As DataRow = CType(pFoldersToCopy(X), DataRow)
            ' Cancel is checked both before and after each folder, so the loop stops as soon as a
            ' folder finishes.
            If Me.mCancelProcessing = True Then Exit For
            pCopying = pCopying + 1
            Me.lblProgressInfo.Text = String.Format("Copying {0} of {1}", pCopying, Me.mNoOfSelectedFolders)

            itmRow("Copied") = "Copying"
            ' The status change is committed at once so the row does not stay in the Modified
            ' state while the copy runs.
            itmRow.AcceptChanges()


            Dim pCurrentFolder As String
            pCurrentFolder = itmRow("Folder").ToString
            Me.mCurrentCopyFolder = pCurrentFolder

            Me.lblCurrentFolder.Text = Me.mCurrentCopyFolder


            ' This lets the labels repaint before the await starts.
            Application.DoEvents()

            Dim pResult As Integer = Await CopyFolders(Me.mCurrentCopyFolder, Me.txtDestination.Text.Trim,
                              "*.*", itmRow("Source").ToString())

            ' CopyFolders reports errors in message boxes and returns 0 when a folder fails, so only
            ' folders it finishes are marked Copied and counted.
            If pResult = 1 Then
                itmRow("Copied") = "Copied"
                itmRow.AcceptChanges()

                pSuccessCount = pSuccessCount + 1
            Else
                itmRow("Copied") = "Failed"
                itmRow.AcceptChanges()
            End If
            Me.ProgressBar1.Properties.Maximum = Me.mNoOfSelectedFolders
            If Me.mCancelProcessing = True Then Exit For
            Try
                ' The bar shows successes only, so failed folders leave it short. For example,
                ' five folders with one failure end at 4 of 5. Any error from setting the value is
                ' ignored.
                Me.ProgressBar1.EditValue = pSuccessCount
            Catch ex As Exception
            End Try

            Application.DoEvents()
        Next

        If Me.mCancelProcessing = True Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Copy Cancelled by User", "Info", MessageBoxButtons.OK)
        Else
            DevExpress.XtraEditors.XtraMessageBox.Show("Copy Completed", "Info", MessageBoxButtons.OK)
        End If
        Me.ProgressBar1.Visible = False
        Me.lblProgressInfo.Visible = False
        Me.lblCurrentFolder.Visible = False
        Me.btnCancel.Enabled = False

    End Sub

    Private Async Function CopyFolders(pSource As String,
                          pDestination As String,
                         pFileFilter As String,
                           pMediaSource As String) As Task(Of Integer)

        ' The destination mirrors the source's path below the media root. For example, destination
        ' "E:\Backup", source "D:\Music\Artist\Album" and media source "D:\Music" give
        ' "E:\Backup\Artist\Album". The separator comes from the rest of the source path, because
        ' the parts are joined by plain concatenation.
        Dim pNewDest As String = pDestination & pSource.Replace(pMediaSource, "")

        ' The parent folder is copied before any subfolders. When the artist-metadata-only option
        ' is set, nothing more is done and the result counts as a success.
        Me.CopyParentFolder(pSource, pDestination, pFileFilter, pMediaSource)

        If Me._CopyArtistMetadataOnlyNoAlbumArtEtc = True Then Return 1

        'Copy Subfolders
        Try

            Dim pFreeSpace As Decimal
            pFreeSpace = Me.mFileCompare.CheckIfEnoughDriveSpace(pSource, pDestination, True) 'bytes
            If pFreeSpace < 10000 Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Not enough space on Destination Drive", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' When low space is not ignored, setting the cancel flag ends the loop in
                ' btnCopy_Click after this folder. Because the return value is 1, the row is still
                ' marked Copied.
                If Not Me.mIgnoreNotEnoughDiskSpaceError Then
                    Me.mCancelProcessing = True
                    Return 1
                End If
            End If


            ' The folder is created first so that its root, for example "E:\", can be read to find
            ' the drive's file system.
            If Not Directory.Exists(pNewDest) Then Directory.CreateDirectory(pNewDest)
            Dim pInfo As DirectoryInfo = New DirectoryInfo(pNewDest)
            Dim pDrive As DriveInfo = New DriveInfo(pInfo.Root.Name)

            'Dont use Robocopy for Flash Drives as it seems to break them / cause error message.

            If pDrive.DriveFormat.Contains("FAT") Or Me._ExcludeMediaFilesOnlyCoptMetaData Then
                Await Me.CopyDirectory(pSource, pNewDest)
            Else
                Dim pCommandLineArgs As String
                If Me._ExcludeImages = True Then
                    ' With images excluded, robocopy receives the media file patterns instead of
                    ' the filter. /s copies non-empty subfolders, /FFT allows FAT-style two-second
                    ' time precision, and /copy:DT copies data and timestamps.
                    pCommandLineArgs = """" & pSource & """ """ & pNewDest & """ " & Me.mFileMediaTypesToCopy & " /s /FFT /copy:DT"
                Else
                    pCommandLineArgs = """" & pSource & """ """ & pNewDest & """ " & pFileFilter & " /s /FFT /copy:DT"
                End If


                ' robocopy.exe is looked for next to the application. Errors from running it are
                ' handled inside RunExeBGAndGetOutput, so the Catch below covers only the earlier
                ' steps.
                Await Me.RunExeBGAndGetOutput(Path.Combine(AppContext.BaseDirectory, "robocopy.exe"), pCommandLineArgs)
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error C:\Windows\System32\robocopy.exe - " & ex.Message)
            Return 0
        End Try

        Return 1

    End Function

    Private Async Function RunExeBGAndGetOutput(pExePathAndName As String, pCommandLineArgs As String) As Task(Of Boolean)

        Try
            ' Success is reported only when the awaited run completes without an exception.
            Await objRunRoboCopyWithProgress.RunExeAndWaitWithOutput(pExePathAndName, pCommandLineArgs)
            Return True

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program:  RoboCopy " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies a tree recursively in one of two modes and returns 1 in every case. Errors are shown
    ''' in a message box, and the rest of the folder where the error happened is skipped.
    ''' </summary>
    Public Async Function CopyDirectory(sourcePath As String, destinationPath As String) As Task(Of Integer)

        Dim dir As New DirectoryInfo(sourcePath)

        If Not Directory.Exists(destinationPath) Then
            Directory.CreateDirectory(destinationPath)
        End If

        ' In metadata-only mode, only files whose extension is in mMetaDataFileTypesToCopy are
        ' copied, and they always overwrite the destination.
        If Me._ExcludeMediaFilesOnlyCoptMetaData Then
            Try
                For Each pItem As FileSystemInfo In dir.GetFileSystemInfos()
                    Dim destPath As String = System.IO.Path.Combine(destinationPath, pItem.Name)

                    If TypeOf pItem Is FileInfo Then

                        ' The extension is lowercased before the lookup. For example, ".NFO" is
                        ' checked as ".nfo".
                        If Me.mMetaDataFileTypesToCopy.Contains(System.IO.Path.GetExtension(pItem.Extension.ToLower)) Then
                            File.Copy(pItem.FullName, destPath, True)
                        End If

                    Else
                        ' Recursively copy sub folders
                        Await CopyDirectory(pItem.FullName, destPath)
                    End If

                    If Me.mCancelProcessing = True Then Exit For

                Next ' Next file
            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show("Error copying flle - " & ex.Message)
            End Try
        Else
            Try
                For Each pFile As FileSystemInfo In dir.GetFileSystemInfos
                    Dim pFilePath As String = System.IO.Path.Combine(destinationPath, pFile.Name)
                    If TypeOf pFile Is FileInfo Then
                        ' A file missing from the destination is always copied. An existing file
                        ' goes through the time test below.
                        If Not File.Exists(pFilePath) Then
                            'New File Copy It
                            Await Me.CopyFile(pFile.FullName, pFilePath)
                            If Me.mCancelProcessing = True Then Exit For
                        Else
                            'Check if File has changed then copyit if it has
                            Dim pCopyFile As FileInfo = New FileInfo(pFilePath)
                            Dim pDestinationModDate As Date = pCopyFile.LastWriteTime

                            ' An existing file is recopied only when its source write time is
                            ' more than 30 minutes after the destination's. For example, destination
                            ' 10:00 and source 10:45 gives 45 and it copies; source 10:20
                            ' gives 20 and it is skipped.
                            If DateDiff(DateInterval.Minute, pDestinationModDate, pFile.LastWriteTime) > 30 Then
                                Await Me.CopyFile(pFile.FullName, pFilePath)
                                If Me.mCancelProcessing = True Then Exit For
                            End If
                        End If
                    Else
                        ' Subfolders recurse into the same method, so each level stops at its own
                        ' next cancel check.
                        Await Me.CopyDirectory(pFile.FullName, pFilePath)
                        If Me.mCancelProcessing = True Then Exit For
                    End If
                Next
            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show("Error copying flle - " & ex.Message)
            End Try


        End If


        Return 1

    End Function

    ''' <summary>
    ''' Copies one file on a background task while the awaiting caller keeps the form responsive,
    ''' and returns 1 whether or not the copy succeeds.
    ''' </summary>
    Private Async Function CopyFile(pSourceFile As String, pDestFile As String) As Task(Of Integer)

        Dim pFile As New FileToCopy
        pFile.Source = pSourceFile
        pFile.Dest = pDestFile

        If Me._ExcludeImages = True Then
            ' With images excluded, only files whose extension is in mFileMediaTypesToDisplay are
            ' copied. Any other file is skipped and still reported as 1.
            If Me.mFileMediaTypesToDisplay.Contains((System.IO.Path.GetExtension(pFile.Source)).Trim.ToLower) = False Then
                Return 1
            End If
        End If

        Try

            ' The label is set here on the UI thread, before the work moves to the background
            ' task.
            Me.lblCurrentFolder.Text = Me.mCurrentCopyFolder & ": " & System.IO.Path.GetFileName(pFile.Source)

            ' LongRunning asks the scheduler for a dedicated thread for the copy. An exception
            ' thrown by FileToCopy.CopyFile is raised again at the Await and caught below.
            Dim objDoCopy As System.Threading.Tasks.Task = New Task(AddressOf pFile.CopyFile, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            objDoCopy.Start()
            Await objDoCopy

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error copying flle - " & ex.Message)
        End Try

        Return 1

    End Function

End Class
