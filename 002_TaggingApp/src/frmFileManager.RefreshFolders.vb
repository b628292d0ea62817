Option Compare Text

Imports System.Collections.Concurrent
Imports DevExpress.XtraEditors

Partial Public Class frmFileManager
    Inherits XtraForm


    ''' <summary>
    ''' Runs three passes against the folders found on disk: deleted or renamed, new, then changed.
    ''' It returns False when it stops early, including on cancel. An error inside a pass is shown
    ''' and the next pass still runs, so True does not mean every pass succeeded.
    ''' </summary>
    Private Async Function RefreshMediFolders() As Task(Of Boolean)

        'This function will check what is in the database vs whats in the source folders
        'for any changes, changed, additions and deletions

        Dim FoldersAdded As New List(Of clsFolderToProcess)

        ' A fresh list and queue on every run, so folders queued by an earlier refresh are not
        ' counted as still on disk.
        _ListOfDirectoriesToProcess = New List(Of clsFolderToProcess)
        _CurrentQueOfDirectoriesToProcess = New ConcurrentQueue(Of clsFolderToProcess)
        lblProgressInfo.Visible = True
        Me.lblProgressInfo.Text = $"Preparing: Finding all '{mMEDIATYPE_MODE}' media folders..."

        ' If this finds no folders, the list stays empty and every folder in the database is
        ' treated as deleted below.
        Await ProcessSourceFolders()

        ' CurrentQueOfDirectoriesToProcess has a list of directories added to the queue via the ProcessSourceFolders routine
        If _CurrentQueOfDirectoriesToProcess.IsEmpty = False Then
            ' add all the current queue items to the new list
            _ListOfDirectoriesToProcess = _CurrentQueOfDirectoriesToProcess.ToList
            ' _ListOfDirectoriesToProcess contains a list of all the source folders to process
            ' _ListOfMediaDirectoriesInDatabase contains all the folders in the appropriate database table 
        End If

        ' Check if any folders have been renamed or deleted
        ' find all media folder in the database which are not in the _ListOfDirectoriesToProcess
        'this indicates a moved or renamed item in the media direcorty

        Dim FoldersDeleted As List(Of clsFolderInDatabase)

        ' This keeps the full on-disk list. _ListOfDirectoriesToProcess is later narrowed to only
        ' the new folders, but the changed-folder join further down needs every folder that
        ' exists.
        FoldersAdded = _ListOfDirectoriesToProcess

        Dim ProcessingAddedIndicator As Boolean = False

        ' Cancel is only checked between passes, so a click takes effect once the current pass has
        ' finished.
        mCancelProcessing = False
        btnCancel.Enabled = True

        '******** Check for deleted or renamed folders
        ' Check if any folders have been renamed or deleted
        ' find all movies in _ListOfMovieDirectoriesInDatabase which are not in _ListOfDirectoriesToProcess
        ' this indicates a moved or renamed movie in the media direcorty

        Me.lblProgressInfo.Text = $"Checking for deleted/renamed '{mMEDIATYPE_MODE}' media folders..."

        Try

            '******** Process Deleted or Renamed media folders

            FoldersDeleted = _ListOfMediaDirectoriesInDatabase.ExceptBy(_ListOfDirectoriesToProcess.Select(Function(ftp As clsFolderToProcess) ftp.Folder), Function(fdb As clsFolderInDatabase) fdb.Folder, StringComparer.InvariantCultureIgnoreCase).ToList()

            ' Folder names are matched without regard to case, so a folder renamed only by case is
            ' not treated as deleted.
            If FoldersDeleted.Count > 0 Then

                ' We have some deleted files

                Me.lblProgressInfo.Text = $"Processing deleted/renamed '{mMEDIATYPE_MODE}' media folders - {FoldersDeleted.Count} were found"

                ' Awaiting the delay frees the UI thread, so the label repaints and a Cancel click
                ' can be handled.
                Await Task.Delay(500)

                ' Set by deletions as well as additions, so the save and reload step below also
                ' runs when folders were only removed.
                ProcessingAddedIndicator = True

                ' remove all the deleted media files
                ' Current media directories are the children of directories 
                ' where compare the folder names in the directory tree. 
                ' find all the directories in the database that no longer exist 

                Select Case mMEDIATYPE_MODE
                    Case "Movies"
                        ' remove all movies that are in FoldersDeleted from the Database
                        ' make sure the cache is empty
                        If mDB.Movies.Any = False Then
                            Return False
                        Else
                            For Each fld As clsFolderInDatabase In FoldersDeleted
                                ' load the corresponding database record
                                Dim movie As MMHDatabase.Movie = mDB.Movies.SingleOrDefault(Function(m) m.MovieId = fld.ID)
                                If movie IsNot Nothing Then
                                    mDB.Movies.Remove(movie)
                                End If
                            Next
                            mDB.SaveChanges()
                        End If

                    Case "TV Series"
                        ' remove all TV series that are in FoldersDeleted from the Database
                        If mDB.TVSeriesList.Any = False Then
                            Return False
                        Else
                            For Each fld As clsFolderInDatabase In FoldersDeleted
                                ' load the corresponding database record
                                Dim mtvseries As MMHDatabase.TVSeries = mDB.TVSeriesList.SingleOrDefault(Function(b) b.TVSeriesId = fld.ID)
                                If mtvseries IsNot Nothing Then
                                    mDB.TVSeriesList.Remove(mtvseries)
                                End If
                            Next
                            mDB.SaveChanges()
                        End If

                    Case "Music Videos"
                        ' remove all music videos that are in FoldersDeleted from the Database
                        If mDB.MusicVideos.Any = False Then
                            Return False
                        Else
                            For Each fld As clsFolderInDatabase In FoldersDeleted
                                ' load the corresponding database record
                                Dim MusicVideo As MMHDatabase.MusicVideo = mDB.MusicVideos.SingleOrDefault(Function(b) b.MusicVideoId = fld.ID)
                                If MusicVideo IsNot Nothing Then
                                    mDB.MusicVideos.Remove(MusicVideo)
                                End If
                            Next
                            mDB.SaveChanges()
                        End If
                    Case "Music"
                        ' remove all albums that are in FoldersDeleted from the Database
                        Dim album As MMHDatabase.Album
                        If mDB.Albums.Any = False Then
                            Return False
                        Else
                            For Each fld As clsFolderInDatabase In FoldersDeleted
                                ' load the corresponding database record
                                album = mDB.Albums.SingleOrDefault(Function(a) a.AlbumId = fld.ID)
                                If album IsNot Nothing Then
                                    ' remove all child records first
                                    mDB.AlbumTracks.RemoveRange(mDB.AlbumTracks.Where(Function(track) track.AlbumId = album.AlbumId))
                                    mDB.Albums.Remove(album)
                                    ' Saving once per album commits each removal separately. An
                                    ' exception partway through keeps the albums already removed.
                                    mDB.SaveChanges()
                                End If
                            Next
                        End If

                End Select
                ' Reload so the displayed data no longer includes the removed records.
                LoadDataFromDatabase(mMEDIATYPE_MODE)

            Else
                ' no folders have been deleted
                Await Task.Delay(1000)
            End If

            If mCancelProcessing = True Then
                Me.btnCancel.Enabled = False
                Return False
            End If

        Catch ex As Exception
            ' No return here, so a failure while removing records still goes on to the new-folder
            ' pass.
            XtraMessageBox.Show($"Error Checking deleted/renamed {mMEDIATYPE_MODE} media folders:{ex.Message}")
        End Try

        '************** Check for new or added folders
        ' Check if any folders have been added - 
        ' find all new folders in _ListOfDirectory which are not in _ListOfMovieDirectoriesInDatabase
        ' these folders need to be added to the local folder


        Me.lblProgressInfo.Text = $"Checking for new '{mMEDIATYPE_MODE}' media folders..."

        Try

            ' compare the source folder with the local folders extract the new ones
            ' FoldersAdded has a list of all folders in all the sources
            ' currently in the media folder
            ' _ListOfMediaDirectoriesInDatabase contains a list of all the files in the 
            ' media folder
            ' compare the 2 lists and extract only the new files to add
            Dim foldersToAdd = FoldersAdded.ExceptBy(_ListOfMediaDirectoriesInDatabase.Select(Function(fdb As clsFolderInDatabase) fdb.Folder), Function(ftp As clsFolderToProcess) ftp.Folder, StringComparer.InvariantCultureIgnoreCase).ToList()

            ' This uses the same case-insensitive rule as the deleted check, so a folder differing
            ' only by case from a database entry is not added again.
            If foldersToAdd.Count > 0 Then
                ' we have some added files
                ' add a record for each
                Me.lblProgressInfo.Text = $"Processing new '{mMEDIATYPE_MODE}' media folders - {foldersToAdd.Count} found..."
                Await Task.Delay(500)
                ProcessingAddedIndicator = True

                ' get the current max ID field and then set mFolder counter to that
                ' so the new folders will have a new ID going forward
                Select Case mMEDIATYPE_MODE
                    Case "Music"
                        ' New folders are numbered from one past the highest existing key. For
                        ' example, a highest AlbumId of 41 gives mFolderCount 42. Music uses
                        ' AlbumId, while Music Videos and TV Series use FolderKey.
                        Dim MaxID As Integer = GetInt(If(mDB.Albums.Any, mDB.Albums.Max(Function(album) album.AlbumId), 0))
                        ' set the Mfoldercount to the current max folder record count
                        mFolderCount = MaxID + 1
                    Case "Music Videos"
                        Dim MaxID As Integer = GetInt(If(mDB.MusicVideos.Any, mDB.MusicVideos.Max(Function(mv) mv.FolderKey), 0))
                        ' set the Mfoldercount to the current max folder record count
                        mFolderCount = MaxID + 1
                    ' Movies has no case here, so for movies mFolderCount keeps whatever value it
                    ' already had.
                    Case "TV Series"
                        Dim MaxID As Integer = GetInt(If(mDB.TVSeriesList.Any, mDB.TVSeriesList.Max(Function(mv) mv.FolderKey), 0))
                        ' set the Mfoldercount to the current max folder record count
                        mFolderCount = MaxID + 1
                End Select

                ' process each new folder found to get its metadata
                ' get the Media info files
                _ListOfDirectoriesToProcess = foldersToAdd
                'foldersToAdd has a list of all the folders that have been added since
                ' the media directory on disk has been scanned

                Await ProcessMediaSourcesAsync()

            End If

            Await Task.Delay(10)

            If mCancelProcessing = True Then
                Me.btnCancel.Enabled = False
                Return False
            End If

            ' have to save the added files
            If ProcessingAddedIndicator = True Then
                ' Now process the new files info

                'start recording folder info in the folders table
                ProgressBar1.Properties.Maximum = _mdtFolders.Rows.Count
                ' The bar runs from 0 to the number of rows collected in _mdtFolders.
                ProgressBar1.EditValue = 0
                ProgressBar1.Visible = True
                lblProgressInfo.Visible = True

                Select Case mMEDIATYPE_MODE
                    Case "Music"
                        lblProgressInfo.Text = $"Saving {_mdtFolders.Rows.Count} Albums to database..."
                        ' Update new info to database by adding
                        SaveAlbumsToDatabase()

                        lblProgressInfo.Text = ""
                    Case "Music Videos"
                        lblProgressInfo.Text = $"Saving {_mdtFolders.Rows.Count} Music Videos to database..."
                        ' Update new info to database by adding
                        SaveMusicVideosToDatabase()

                        lblProgressInfo.Text = ""
                    Case "Movies"
                        lblProgressInfo.Text = $"Saving {_mdtFolders.Rows.Count} Movies to database..."
                        ' Update new info to database by adding
                        SaveMoviesToDatabase()

                        lblProgressInfo.Text = ""
                    Case "TV Series"
                        lblProgressInfo.Text = $"Saving {_mdtFolders.Rows.Count} TV Series to database..."
                        ' Update new info to database by adding
                        SaveTVSeriesToDatabase()

                        lblProgressInfo.Text = ""
                End Select

                ' Reload so newly saved folders appear before the changed-folder pass.
                LoadDataFromDatabase(mMEDIATYPE_MODE)

                ProgressBar1.Visible = False
            Else
                ' no new files found
                Await Task.Delay(1500)
            End If

        Catch ex As Exception
            XtraMessageBox.Show($"Error Checking for new {mMEDIATYPE_MODE} media folders:{ex.Message}")
        End Try

        If mCancelProcessing = True Then
            Me.btnCancel.Enabled = False
            Return False
        End If

        '************** Check for changed folders
        Me.lblProgressInfo.Text = $"Checking for changed '{mMEDIATYPE_MODE}' media folders..."

        ' .Folder is the folder name of the directory that was processed.
        ' .SourceFolder is the root folder from the directory tree
        ' eg folder structure \twotestsourcefolders\sourcefolder1\folder1 would give
        ' .Folder = "folder1"
        ' .SourceFolder = "sourcefolder1"

        Try
            ' Get all the folders that currently exist
            ' compare to the folders that are already in the database
            ' find all the folders that have different code
            Dim FoldersChanged = From dbFolder In _ListOfMediaDirectoriesInDatabase
                                 Join FolderToProcess In FoldersAdded
                                 On dbFolder.Folder.ToUpperInvariant() Equals FolderToProcess.Folder.ToUpperInvariant()
                                 Where dbFolder.HashCode <> FolderToProcess.HashCode
                                 Select dbFolder.Folder, dbFolder.ID, dbFolder.SoureFolder, FolderToProcess.HashCode

            '*****************
            ' have to save the changed files
            '*****************
            ' Now find the changed folders 
            Await Task.Delay(500)

            ' FoldersChanged is a deferred query. Any, Count and the loop below each run the join
            ' again over the same two lists.
            If FoldersChanged.Any Then

                ' We have some files that have changed
                Me.lblProgressInfo.Text = $"Processing changed '{mMEDIATYPE_MODE}' media folders - {FoldersChanged.Count} found..."

                Await Task.Delay(500)

                Dim ListOfChangedFolders As New List(Of clsFolderInDatabase)
                ' The hash taken from disk replaces the stored one, paired with the database ID,
                ' so the update can rewrite the existing record instead of adding a new one.
                For Each fc In FoldersChanged
                    ListOfChangedFolders.Add(New clsFolderInDatabase With {.Folder = fc.Folder, .ID = fc.ID, .SoureFolder = fc.SoureFolder, .HashCode = fc.HashCode})
                Next

                Await UpdateChagedMediaDirectoriesForSourceAsync(ListOfChangedFolders)

                ' Reload so the updated records are shown.
                LoadDataFromDatabase(mMEDIATYPE_MODE)
            Else
                ' no files have changed
                Await Task.Delay(1000)
            End If

        Catch ex As Exception
            XtraMessageBox.Show($"Error Checking for changed {mMEDIATYPE_MODE} media folders:{ex.Message}")
        End Try

        ' This is reached only when no cancel was seen, even if one of the passes reported an
        ' error.
        Me.lblProgressInfo.Text = ""
        Me.lblProgressInfo.Visible = False
        Me.btnCancel.Enabled = False

        Return True

    End Function

End Class
