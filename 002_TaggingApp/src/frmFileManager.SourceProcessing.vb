' Runs media scanning as throttled parallel stages. ProcessSourceFolders and
' ProcessMediaSourcesAsync walk _ListOfCurrentSources and start one background task per existing
' source directory. The latter hands each source to ProcessMediaDirectoriesForSourceAsync, which
' runs ProcessMediaFilesForFolderAsync on each of that source's entries in
' _ListOfDirectoriesToProcess. UpdateChagedMediaDirectoriesForSourceAsync applies the same
' per-folder pattern to a supplied list of database folders. Each level gates work with its own
' SemaphoreSlim and checks the shared mCancelProcessing flag after each slot is acquired.
Option Compare Text
Imports System.IO
Imports System.Data.SqlClient
Imports System.Threading
Imports TaggingLibrary
Imports TagLib
Imports TaggingApp.Downloader
Imports TagLib.Matroska
Imports DevExpress.XtraBars.Ribbon.Customization
Imports DevExpress.XtraRichEdit.InternalRtfReader
Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

#Region " PRIVATE VARs and Constants "
#End Region

#Region " General Routines "
#End Region

#Region " PROCESSING FOLDERS HANDLERS "

#Region " Step 1 - Ensure any existing Directory Tasking completed from any prior processing is completed "
#End Region

#Region " Step 2 - Process all Media Tasks "

    Private Async Function ProcessSourceFolders() As Task(Of Boolean)

        'This procdure runs through all the current Source folders that are active values

        Dim listOfTasks As New List(Of Task)

        ' Determine the number of threads to use (adjust as needed)
        Dim numberOfThreads As Integer = Environment.ProcessorCount
        ' Slots scale with core count: 2 below four processors, 4 for four or five, and 6 for six
        ' or more, so 8 processors lets 6 sources run at once.
        Dim maxConcurrency = 2 ' Number of sources that will run at once
        If numberOfThreads >= 4 Then maxConcurrency = 4
        If numberOfThreads >= 6 Then maxConcurrency = 6

        Dim semaphore As New SemaphoreSlim(maxConcurrency)

        For Each sourceDirectory As String In _ListOfCurrentSources

            ' The slot is taken before a task starts, which is what caps concurrency. The running
            ' task hands it back when it finishes, or the Else branch below returns it at once.
            Await semaphore.WaitAsync() ' Wait for permission to process
            If mCancelProcessing Then Exit For

            If System.IO.Directory.Exists(sourceDirectory) Then
                listOfTasks.Add(Task.Run(Async Function()
                                             ' Execute processing logic here
                                             Await GetFoldersToProcessAsync(New DirectoryInfo(sourceDirectory), sourceDirectory)
                                             semaphore.Release() ' Release after processing
                                             Return
                                         End Function))


                If mCancelProcessing Then Exit For
            Else
                ' A missing source starts no task, so its slot has to be returned here or later
                ' WaitAsync calls would run out of slots.
                semaphore.Release()
            End If

        Next

        ' Await the completion of all asynchronous tasks
        Await Task.WhenAll(listOfTasks)

        ' Reached once WhenAll completes; an exception thrown inside a started task would have
        ' been rethrown by WhenAll instead.
        Return True

    End Function

    Private Async Function ProcessMediaSourcesAsync() As Task(Of Boolean)
        Dim listOfTasks As New List(Of Task)

        ' Determine the number of threads to use (adjust as needed)
        Dim numberOfThreads As Integer = Environment.ProcessorCount
        Dim maxConcurrency = 1 ' Number of sources that will run at once
        If numberOfThreads >= 2 Then maxConcurrency = 3
        ' _NoOfMediaDirTasks keeps the core-based value from before the mode override below. With
        ' 4 processors in MUSIC mode, sources run two at a time while 3 is still passed on per
        ' source.
        Dim _NoOfMediaDirTasks As Integer = maxConcurrency
        ' Option Compare Text makes these tests ignore case, so "Music" or "tv series" also select
        ' the lower limit of 2.
        If Me.mMEDIATYPE_MODE = "MUSIC" Or Me.mMEDIATYPE_MODE = "Music Video" Or Me.mMEDIATYPE_MODE = "TV Series" Then maxConcurrency = 2

        Dim semaphore As New SemaphoreSlim(maxConcurrency)

        For Each sourceDirectory As String In _ListOfCurrentSources

            Await semaphore.WaitAsync() ' Wait for permission to process
            If mCancelProcessing Then Exit For

            If System.IO.Directory.Exists(sourceDirectory) Then

                ' The Finally returns the slot even if processing throws, so a failing source
                ' cannot starve the rest.
                listOfTasks.Add(Task.Run(Async Function()
                                             Try
                                                 Await ProcessMediaDirectoriesForSourceAsync(sourceDirectory, _NoOfMediaDirTasks)
                                             Finally
                                                 semaphore.Release() ' Release after processing, also after an error
                                             End Try
                                         End Function))
                If mCancelProcessing Then Exit For
            Else
                semaphore.Release()
            End If

        Next

        ' Await the completion of all asynchronous tasks
        Await Task.WhenAll(listOfTasks)
        Return True

    End Function

    ''' <summary>
    ''' Handles one source. It runs each of the source's folders in a task, one at a time in music,
    ''' music video and TV series modes and two at a time otherwise.
    ''' </summary>
    Private Async Function ProcessMediaDirectoriesForSourceAsync(pSource As String, pNoOMediaDirTasksToRun As Integer) As Task(Of Boolean)

        Dim _listOfMusicFoldersToProcess As List(Of clsFolderToProcess)

        Dim listOfTasks As New List(Of Task)
        Dim semaphore As SemaphoreSlim
        If Me.mMEDIATYPE_MODE = "MUSIC" Or Me.mMEDIATYPE_MODE = "Music Video" Then
            semaphore = New SemaphoreSlim(1)
        ElseIf Me.mMEDIATYPE_MODE = "TV Series" Then
            semaphore = New SemaphoreSlim(1)
        Else
            semaphore = New SemaphoreSlim(2)
        End If

        ' Partition the list
        _listOfMusicFoldersToProcess = _ListOfDirectoriesToProcess.FindAll(Function(item) item.SoureFolder.Equals(pSource, StringComparison.Ordinal))

        ' The selection above matches SoureFolder to pSource with an ordinal, case-sensitive
        ' comparison, unlike the text-compare mode tests, so only exactly equal paths are picked.
        Try
            For Each clsfolder As clsFolderToProcess In _listOfMusicFoldersToProcess
                Await semaphore.WaitAsync() ' Wait for permission to process
                ' Checked after WaitAsync, so a cancel raised while waiting for a slot stops the
                ' loop before another task launches.
                If mCancelProcessing Then Exit For
                listOfTasks.Add(Task.Run(Async Function()
                                             Try
                                                 ' Execute processing logic here
                                                 Await ProcessMediaFilesForFolderAsync(clsfolder)
                                             Finally
                                                 semaphore.Release() ' Release after processing, also after an error
                                             End Try
                                             Return
                                         End Function))
                If mCancelProcessing Then Exit For
                ' A 5 ms pause between launches staggers task start-up.
                Await Task.Delay(5)
            Next

        Catch ex As Exception
            ' This Catch covers only the launching loop; exceptions inside the tasks surface from
            ' WhenAll below.
            Return False
        End Try

        ' Await the completion of all asynchronous tasks
        Await Task.WhenAll(listOfTasks)

        Return True

    End Function

    ''' <summary>
    ''' Re-processes a caller-supplied list of database folders with the same launch pattern. It
    ''' allows 2 concurrent folders in music, music video and TV series modes and 3 otherwise.
    ''' </summary>
    Private Async Function UpdateChagedMediaDirectoriesForSourceAsync(pUpdateFolderList As List(Of clsFolderInDatabase)) As Task(Of Boolean)

        Dim listOfTasks As New List(Of Task)

        Dim semaphore As SemaphoreSlim
        If Me.mMEDIATYPE_MODE = "MUSIC" Or Me.mMEDIATYPE_MODE = "Music Video" Or Me.mMEDIATYPE_MODE = "TV Series" Then
            semaphore = New SemaphoreSlim(2)
        Else
            semaphore = New SemaphoreSlim(3)
        End If

        Try

            For Each clsFolder As clsFolderInDatabase In pUpdateFolderList
                Await semaphore.WaitAsync() ' Wait for permission to process
                ' Checked after WaitAsync, so no new folder task starts once cancellation is set.
                If mCancelProcessing Then Exit For
                listOfTasks.Add(Task.Run(Async Function()
                                             Try
                                                 ' Execute processing logic here
                                                 Await ProcessMediaFilesForFolderAsync(clsFolder)
                                             Finally
                                                 semaphore.Release() ' Release after processing, also after an error
                                             End Try
                                             Return
                                         End Function))

                If mCancelProcessing Then Exit For
                ' A 5 ms pause between launches staggers task start-up.
                Await Task.Delay(5)

            Next

        Catch ex As Exception
            Return False
        End Try

#Region "Process Other Directories"

#End Region

        ' Await the completion of all asynchronous tasks
        Await Task.WhenAll(listOfTasks)

        ' Returned once the loop has finished and every launched task has completed.
        Return True

    End Function

#End Region

#Region " Step 3 - Process all files in the Directories or Containers (such as a Album etc) "
#End Region

#Region " PROCESSING FILES HANDLERS "
#End Region

#End Region

End Class
