' Walks a music folder tree and, for each folder with FLAC files, either runs the external
' bs1770gain.exe tool to measure ReplayGain or reads the tags already in the files, then adds the
' results to the grid. ProcessReplyGainDirectoryTree recurses depth-first and calls
' ProcessReplayGainMediaFiles for each folder. That method picks the path from the
' _AnalyzeReplayGain and _GetExistingReplayGain flags, waits for RunReplayGainAndWait, removes the
' temporary ReplayGain.txt and advances the progress bar. The recursion shares mCancelProcessing,
' _CurrentFolder and mNoOfFoldersProcessed. GetFoldersToProcessAsync separately gathers folders
' that hold audio files, and grid double-clicks open album art, channel volume or Explorer.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports MMH
Imports MMHDatabase

Partial Public Class frmMusicAudioBatchLauncher
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' Builds _ListOfDirectoriesToProcess in pre-order: a parent is added before its children,
    ''' which are visited by name, so Music, Music\A, Music\A\CD1 appear in that order. An
    ''' "extrafanart" folder and everything below it are skipped and return False. Errors while
    ''' listing subfolders are swallowed, so the result is True even for a partly read tree.
    ''' </summary>
    Private Async Function GetFoldersToProcessAsync(ByVal pDirectory As DirectoryInfo) As Task(Of Boolean)
        If pDirectory.Name = "extrafanart" Then
            Return False
        End If
        If DoesFolderContainAudioFiles(pDirectory) Then
            _ListOfDirectoriesToProcess.Add(pDirectory)
        End If
        ' Recurse over any sub-directories. 
        Try

            For Each diChild In pDirectory.GetDirectories().OrderBy(Function(x) x.Name)
                ' Folders marked Hidden or System, and the recycle bin, are skipped along with
                ' their whole subtree.
                If ((diChild.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) <> 0) Or (diChild.Name = "$RECYCLE.BIN") Then
                    ' this folder should be skipped so do nothing here
                Else
                    Await GetFoldersToProcessAsync(diChild)
                End If
            Next
        Catch ex As Exception

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Handles the folder's own files before its children, in name order. A failing child sets the
    ''' result to False and shows a message, but its siblings are still processed. An error while
    ''' listing children stops this level and returns False.
    ''' </summary>
    Private Async Function ProcessReplyGainDirectoryTree(pDirectory As DirectoryInfo, pUpdateFiles As Boolean) As Task(Of Boolean)
        ' Checked at every level, so a cancel request stops before the next folder starts. The
        ' folder already running finishes first.
        If mCancelProcessing Then
            Return False
        End If
        ' The result for this folder's own files does not affect tResult; only the child folders
        ' do.
        Await ProcessReplayGainMediaFiles(pDirectory)
        Dim tResult As Boolean = True
        Try
            For Each diChild In pDirectory.GetDirectories().OrderBy(Function(x) x.Name)
                If ((diChild.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) <> 0) Or (diChild.Name = "$RECYCLE.BIN") Then
                    ' this folder should be skipped so do nothing here
                Else
                    Try
                        If Not Await ProcessReplyGainDirectoryTree(diChild, pUpdateFiles) Then
                            tResult = False
                        End If
                    Catch ex As Exception
                        tResult = False
                        XtraMessageBox.Show("Error processing folder: " & diChild.FullName & " - " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    End Try
                    ' Keeps the UI responsive between folders.
                    Application.DoEvents()
                End If
            Next
        Catch ex As Exception
            XtraMessageBox.Show("Error processing folder: " & pDirectory.FullName & " - " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Return False
        End Try
        Return tResult
    End Function

    Private Async Function ProcessReplayGainMediaFiles(pDirectory As DirectoryInfo) As Task(Of Boolean)
        If mCancelProcessing Then
            Return False
        End If
        ' An "extrafanart" folder returns before the counter is incremented, so it never advances
        ' the progress bar.
        If pDirectory.Name = "extrafanart" Then
            Return True
        End If
        _CurrentFolder = pDirectory.FullName
        ' Set the label
        Me.lblInfo.Text = "Processing folder:  " & _CurrentFolder & " (" & pDirectory.GetFiles("*.flac").Length & " files)"

        Dim tFileArray = pDirectory.GetFiles("*.flac")
        If tFileArray.Count > 0 Then
            Me.MarqueeProgressBarControl1.Visible = True
            ' Analysis takes priority over reading existing tags. If neither flag is set, no rows
            ' are added, but the folder is still counted.
            If Me._AnalyzeReplayGain Then
                Await RunReplayGainAndWait(pDirectory.FullName, "*.flac")

                ' Now insert the info into the table to use for sorting and filtering 
                UpdateGridWithReplayGainFileInfo(_CurrentFolder)

                Application.DoEvents()

            Else
                If Me._GetExistingReplayGain Then
                    For Each tFile In tFileArray
                        AddFileWithExistingReplayGainInfoToGrid(tFile.FullName)
                        Application.DoEvents()
                    Next
                End If
            End If
        End If
        ' Now delete the ReplayGain.txt file
        Try
            ' File.Delete does not throw when the file is missing, so this is harmless on the
            ' tag-reading path, where no report was written.
            File.Delete(Path.Combine(_CurrentFolder, "ReplayGain.txt"))
        Catch ex As Exception
            Me.MarqueeProgressBarControl1.Visible = False
            XtraMessageBox.Show("Error Deleting ReplayGain temp file: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
        mNoOfFoldersProcessed = mNoOfFoldersProcessed + 1

        Try
            Me.MarqueeProgressBarControl1.Visible = False
            ' The position counts every folder visited here, including folders without any FLAC
            ' files.
            Me.ProgressBarControl1.Position = mNoOfFoldersProcessed
        Catch ex As Exception

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds a command line such as "D:\Music\Album\*.flac" --replaygain -f
    ''' "D:\Music\Album\ReplayGain.txt" --unit=ebu, which passes the wildcard to the tool. The
    ''' result is always True.
    ''' </summary>
    Private Async Function RunReplayGainAndWait(pSelectedFolder As String, pFileType As String) As Task(Of Boolean)
        ' Run the batch file to process all files in the current folder 
        Dim tAudioFilePath As String = Path.Combine(pSelectedFolder, pFileType)
        Dim invokeWriteToFile = New ReplayGainReportWriter(Path.Combine(pSelectedFolder, "ReplayGain.txt"))
        Dim tBS1770Path = Path.Combine(AppContext.BaseDirectory, "bs1770gain.exe")
        Dim tArgument As String = """" & tAudioFilePath & """" & " --replaygain -f " & """" & Path.Combine(pSelectedFolder, "ReplayGain.txt") & """" & " --unit=ebu"
        ' A Task is constructed and started explicitly so the LongRunning option can be passed,
        ' giving the capture its own thread while the UI thread awaits it.
        Dim Task = New Task(Sub() RunReplyaGainAndCaptureOutput(tBS1770Path, tArgument, pSelectedFolder), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
        Task.Start()
        Await Task
        Application.DoEvents()
        Return True
    End Function

    Private Async Sub gridView1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.DoubleClick
        Dim view As GridView = sender
        ' MousePosition is in screen coordinates and must be converted to grid coordinates for the
        ' hit test.
        Dim pt As Point = view.GridControl.PointToClient(MousePosition)
        Await DoRowDoubleClick(view, pt)
    End Sub

    Private Async Function DoRowDoubleClick(ByVal view As GridView, ByVal pt As Point) As Task(Of Boolean)
        Dim info As GridHitInfo = view.CalcHitInfo(pt)

        If info.InRow OrElse info.InRowCell Then
            Dim colcaption As String
            Dim rowHandle1 = info.RowHandle

            ' Negative handles, such as group rows, are ignored.
            If rowHandle1 > -1 Then
                Dim selectedRow1 As DataRow = view.GetDataRow(rowHandle1)
                Dim tFolderName As String = selectedRow1("Folder")
                Dim CurrentColumn As GridColumn = info.Column
                If CurrentColumn Is Nothing Then
                    Return False
                End If
                colcaption = ""
                colcaption = CurrentColumn.Caption
                ' Opens a modal album-art dialog for the clicked row's folder, using the artist
                ' and album read from its first media file. The row is kept in mCurrentGridrow
                ' while the dialog is open.
                If colcaption = "Disc Art file" Or CurrentColumn.Name = "Disc Art" Then
                    mCurrentGridrow = selectedRow1
                    Dim tArtist = ""
                    Dim tAlbum = ""
                    GetArtistAndAlbumNamesFromFirstMediaFile(tFolderName, tArtist, tAlbum)
                    frmAlbumArt = New frmShowAlbumArt("")
                    frmAlbumArt.Artist = tArtist
                    frmAlbumArt.Album = tAlbum
                    frmAlbumArt.AlbumFolder = tFolderName
                    frmAlbumArt.ShowDialog()
                    frmAlbumArt = Nothing
                    Return True
                ElseIf colcaption = "No. Channels" Or colcaption = "Silent Channels" Then
                    Dim tTrackFile As String = Path.Combine(selectedRow1("Folder"), selectedRow1("FileName"))
                    Dim frmCV As New frmChannelVolume
                    frmCV.AllowSelectFoldersAndFiles(False)
                    frmCV.Show()
                    Await frmCV.LoadFilesForFolderName(selectedRow1("Folder"))
                    Return True
                Else
                    ' Any other column opens the folder in Explorer, but only if it still exists.
                    If Directory.Exists(tFolderName) Then
                        Process.Start("explorer.exe", tFolderName)
                    End If
                End If
            End If
        End If
        ' Returns True even when the click landed outside a data row.
        Return True
    End Function

End Class
