' Runs batch jobs over folders and limits how many run at once. Album art, disc art and DR
' processing go through the form's directory list and run at most two folder processors at a time.
' Silent-channel processing walks a directory tree depth-first and handles each folder's supported
' files with two, four or eight concurrent calls, depending on the core count. Each loop waits on
' a SemaphoreSlim before it starts a Task.Run worker, and the worker frees its slot in Finally.
' The shared mCancelProcessing flag stops new work from starting, but work already started is left
' to finish.
Imports System.IO
Imports VelsaVo
Imports VelsaVo.DirectoryResult
Imports VelsaVo.MusicFile
Imports VelsaVo.SearchEngines
Imports MMHDatabase.DatasetMusicTableAdapters

Partial Public Class frmMusicAudioBatchLauncher
    Inherits DevExpress.XtraEditors.XtraForm

    Private Async Function ProcessAlbumArtDirectoriesAsync(pExtractEmbeddedArtIfFileMissing As Boolean) As Task(Of Boolean)
        ' this subroutine is invoked from ProcessAlbumFoldersTree
        Dim lAllAlbumArtProcessingReports = Enumerable.Empty(Of AlbumArtProcessingInfo)()
        ' A lock is needed because up to two workers can reach the SyncLock block at the same
        ' moment and replace the shared sequence.
        Dim lReportsLock As New Object()

        ' create cover art on disk from embedded
        Dim lSemaphore As New System.Threading.SemaphoreSlim(2) ' Allow up to 2 concurrent tasks
        Dim tasks As New List(Of Task)()

        Dim lCount As Integer = 0
        Dim lTotalFolders As Integer = _ListOfDirectoriesToProcess.Count

        Try
            For Each lDirectory As System.IO.DirectoryInfo In _ListOfDirectoriesToProcess
                ' When two workers are running, the loop waits here until one of them calls
                ' Release in its Finally block.
                Await lSemaphore.WaitAsync
                lCount += 1
                lblInfo.Text = "Processing (in Parallel 2 folders) most recently started: " & lCount & " of " & lTotalFolders
                ' A For Each variable in VB is new on each iteration, so each lambda keeps its own
                ' folder.
                tasks.Add(Task.Run(
                Async Function()
                    Try

                        Dim lBatchProcessor As New BatchAlbumArtInfoProcessor(lDirectory)
                        ' The order matters: the files are initialized first, then the art is
                        ' processed, and only then are reports built from the same processor.
                        Await lBatchProcessor.InitializeAudioFiles().ConfigureAwait(True)

                        'do the normalization across all the images of the same dimension
                        Await lBatchProcessor.ProcessArt(pProcessFresh:=True, pExtractEmbeddedArtIfFileMissing).ConfigureAwait(True)

                        Dim lAlbumArtProcessingReports = lBatchProcessor.CreateAlbumArtProcessingInfo()
                        SyncLock lReportsLock
                            For Each lAlbumArtProcessingReport In lAlbumArtProcessingReports
                                lAllAlbumArtProcessingReports = lAllAlbumArtProcessingReports.Concat({lAlbumArtProcessingReport})
                            Next
                        End SyncLock

                    Finally
                        ' Release runs even when a folder fails. Without it, two failures would
                        ' use up both slots and the next WaitAsync would never return.
                        lSemaphore.Release()

                    End Try
                End Function))

                ' Cancellation is checked only after a launch, so the folder just started still
                ' runs; only the folders not yet started are skipped.
                If mCancelProcessing Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' If launching throws, the function returns False here, before the WhenAll below, so
            ' tasks already started are not awaited.
            Return False
        End Try

        ' This await is outside the Try, so an exception from a worker comes out of this function
        ' instead of giving False.
        Await Task.WhenAll(tasks)

        lblInfo.Text = ""
        Return True


    End Function

    ''' <summary>
    ''' Follows the same bounded two-at-a-time pattern for disc art, but collects no reports.
    ''' </summary>
    Private Async Function ProcessAlbumDiscArtDirectoriesAsync() As Task(Of Boolean)
        ' this subroutine is invoked from ProcessAlbumFoldersTree

        Dim lSemaphore As New System.Threading.SemaphoreSlim(2) ' Allow up to 2 concurrent tasks
        Dim tasks As New List(Of Task)()

        Dim lCount As Integer = 0
        Dim lTotalFolders As Integer = _ListOfDirectoriesToProcess.Count

        Try
            For Each lDirectory As System.IO.DirectoryInfo In _ListOfDirectoriesToProcess
                Await lSemaphore.WaitAsync
                lCount += 1
                lblInfo.Text = "Processing (in Parallel 2 folders) most recently started: " & lCount & " of " & lTotalFolders
                tasks.Add(Task.Run(
                Async Function()
                    Try
                        Dim lBatchProcessor As New BatchDiscArtInfoProcessor(lDirectory)
                        Await lBatchProcessor.InitializeAudioFiles().ConfigureAwait(True)

                        'do the normalization across all the images of the same dimension
                        Await lBatchProcessor.ProcessArt().ConfigureAwait(True)

                    Finally
                        lSemaphore.Release()

                    End Try
                End Function))

                If mCancelProcessing Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            Return False
        End Try

        Await Task.WhenAll(tasks)

        lblInfo.Text = ""
        Return True


    End Function

    ''' <summary>
    ''' Follows the same two-at-a-time pattern and runs DR processing on each folder once its audio
    ''' files are initialized.
    ''' </summary>
    Private Async Function ProcessAlbumDRDirectoriesAsync() As Task(Of Boolean)
        ' this subroutine is invoked from ProcessAlbumFoldersTree

        Dim lSemaphore As New System.Threading.SemaphoreSlim(2) ' Allow up to 2 concurrent tasks
        Dim tasks As New List(Of Task)()

        Dim lCount As Integer = 0
        Dim lTotalFolders As Integer = _ListOfDirectoriesToProcess.Count

        Try
            For Each lDirectory As System.IO.DirectoryInfo In _ListOfDirectoriesToProcess
                Await lSemaphore.WaitAsync
                lCount += 1
                lblInfo.Text = "Processing (in Parallel 2 folders) most recently started: " & lCount & " of " & lTotalFolders
                tasks.Add(Task.Run(
                Async Function()
                    Try

                        Dim lBatchProcessor As New BatchAlbumDrProcessor(lDirectory)
                        Await lBatchProcessor.InitializeAudioFiles().ConfigureAwait(True)

                        Await lBatchProcessor.ProcessDR().ConfigureAwait(True)

                    Finally
                        lSemaphore.Release()

                    End Try
                End Function))

                If mCancelProcessing Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            Return False
        End Try

        Await Task.WhenAll(tasks)

        lblInfo.Text = ""
        Return True


    End Function

    ''' <summary>
    ''' Processes a folder's own files before it visits its subfolders, in name order. It gives
    ''' False only when cancellation is already set on entry.
    ''' </summary>
    Private Async Function ProcessSilentChannelsDirectoryTree(pDirectory As DirectoryInfo) As Task(Of Boolean)
        If mCancelProcessing Then
            Return False
        End If
        Await ProcessSilentChannelsMediaFilesParallel(pDirectory)

        Try
            For Each lDirectory As System.IO.DirectoryInfo In pDirectory.GetDirectories.OrderBy(Function(x) x.Name)
                ' The attribute test is zero only when neither the Hidden flag nor the System flag
                ' is set.
                If (lDirectory.Attributes And (IO.FileAttributes.Hidden Or IO.FileAttributes.System)) = 0 AndAlso
                    lDirectory.Name <> "$RECYCLE.BIN" Then

                    ' Process Subdirectories (Depth-First)
                    System.Windows.Forms.Application.DoEvents()
                    Await ProcessSilentChannelsDirectoryTree(lDirectory)
                End If
            Next
        Catch ex As Exception
            ' An error while listing or recursing shows a generic message and ends the walk at
            ' this level. The function still gives True.
            DevExpress.XtraEditors.XtraMessageBox.Show("error")
        End Try
        Return True
    End Function

    Private Async Function ProcessSilentChannelsMediaFilesParallel(pDirectory As DirectoryInfo) As Task(Of Boolean)
        ' Sets the concurrency from the core count. For example, 2 cores give 2, 6 cores give 4,
        ' and 16 cores give 8.
        Dim lProcessors As Integer = Environment.ProcessorCount
        Dim lMaxConcurrentTasks = 2 ' Default to 2
        If lProcessors >= 4 Then
            lMaxConcurrentTasks = 4 ' Use 4 if we have 4 or more cores
        End If
        If lProcessors >= 8 Then
            lMaxConcurrentTasks = 8 ' Use 8 if we have 8 or more cores
        End If

        Dim lSemaphore As New System.Threading.SemaphoreSlim(lMaxConcurrentTasks)

        Dim tasks As New List(Of Task)()

        For Each file As FileInfo In pDirectory.EnumerateFiles()
            ' Extension includes the leading dot and is compared in lower case. Files with no
            ' extension are skipped.
            If file.Extension <> "" AndAlso mSupportedsForTagging.Contains(file.Extension.ToLower) Then

                Await lSemaphore.WaitAsync()

                tasks.Add(Task.Run(
            Async Function()
                Try

                    ' ConfigureAwait(False) lets the rest of the code continue on a pool thread.
                    ' Delete is passed as the post-process action.
                    Await ProcessMediaFiles(pProcessFresh:=True, pDirectoryPart:=file.DirectoryName, pFileNamePart:=file.Name, pProcessStatus:=CommonIO.cEnumPostProcessAction.Delete).ConfigureAwait(False)

                Catch ex As Exception
                    ' The rethrow keeps the original exception, and Finally still frees the slot
                    ' first.
                    Throw

                Finally
                    lSemaphore.Release()

                End Try
            End Function))
            End If
            ' Cancellation is checked after every file, including files that are skipped.
            If mCancelProcessing Then
                Exit For
            End If
        Next

        Await Task.WhenAll(tasks)
        ' Counts the folder only after all its files finish, including folders with no supported
        ' files.
        mNoOfFoldersProcessed += 1

        Return True

    End Function


End Class
