' Scans folders and fills mdtSources with one row per supported media file: either tag and
' MusicBrainz ID data read with TagLib, or the audio channel count read with MediaInfo. Both scans
' share the same state: _CurrentFolder holds the folder being read, mCancelProcessing stops a scan
' before a folder starts, and mNoOfFoldersProcessed drives ProgressBarControl1.
' Application.DoEvents is called throughout so the form repaints and the cancel flag can change
' while the loop runs. A separate path walks a folder tree and has ffmpeg cut the first 30 seconds
' of each .m2ts, .mkv or .mp4 video into a sibling file.
Imports System.IO
Imports DevExpress.XtraEditors
Imports TagLib

Partial Public Class frmMusicAudioBatchLauncher
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' Adds one mdtSources row per supported file in a single folder; it does not descend into
    ''' subfolders itself.
    ''' </summary>
    Private Sub ProcessMusicBrainzMediaFiles(ByVal pDirectory As DirectoryInfo)
        Dim mLocalTagFile As TagLib.File
        Dim lArtist As String = ""
        Dim lAlbum As String = ""
        Dim lAlbumArtist As String = ""
        Dim lReleaseID As String = ""
        Dim lReleaseGroupID As String = ""
        Dim lReleaseArtistID As String = ""

        ' Both checks run once per folder, before any file is read, so a cancel takes effect at
        ' the next folder and not in the middle of one.
        If pDirectory.Name = "extrafanart" Then Exit Sub
        If mCancelProcessing Then Exit Sub

        _CurrentFolder = pDirectory.FullName
        Dim lContainsAudio As Boolean = False
        lblInfo.Text = "Processing folder: " & _CurrentFolder
        System.Windows.Forms.Application.DoEvents()
        Dim fs = pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name)
        For Each fi As FileInfo In fs

            ' The extension is trimmed and lowercased before the lookup, so "Song.FLAC" is checked
            ' as ".flac"; files with no extension are skipped.
            If fi.Extension.Trim = "" OrElse Not mSupportedsForTagging.Contains(fi.Extension.Trim.ToLower) Then
                Continue For
            End If
            ' The folder counts as holding audio once any supported file is found, even if TagLib
            ' later fails to open that file.
            lContainsAudio = True
            ' The values are reset for each file so that tags from the previous file never carry
            ' into this row.
            lArtist = ""
            lAlbumArtist = ""
            lAlbum = ""
            lReleaseID = ""
            lReleaseGroupID = ""
            lReleaseArtistID = ""

            Try
                Try
                    mLocalTagFile = TagLib.File.Create(New TagLib.File.LocalFileAbstraction(fi.FullName))
                Catch ex As Exception
                    ' A file TagLib cannot open is skipped, and the later files in the folder are
                    ' still listed.
                    Continue For
                End Try

                ' The artist is the first performer, or else the first album artist, or else an
                ' empty string.
                If mLocalTagFile.Tag.Performers.Count > 0 Then
                    lArtist = modUtils.GetString(mLocalTagFile.Tag.Performers(0))
                ElseIf mLocalTagFile.Tag.AlbumArtists.Count > 0 Then
                    lArtist = modUtils.GetString(mLocalTagFile.Tag.AlbumArtists(0))
                Else
                    lArtist = ""
                End If
                lAlbum = modUtils.GetString(mLocalTagFile.Tag.Album)

                If mLocalTagFile.Tag.AlbumArtists.Count > 0 Then
                    lAlbumArtist = modUtils.GetString(mLocalTagFile.Tag.AlbumArtists(0))
                End If

                lReleaseGroupID = modUtils.GetString(mLocalTagFile.Tag.MusicBrainzReleaseGroupId)
                lReleaseID = modUtils.GetString(mLocalTagFile.Tag.MusicBrainzReleaseId)
                lReleaseArtistID = modUtils.GetString(mLocalTagFile.Tag.MusicBrainzReleaseArtistId)

                ' The tag file is disposed before the row is built, so the file handle is released
                ' even when adding the row fails.
                mLocalTagFile.Dispose()

                Try
                    ' The column positions run from 0 (folder) to 7 (release group ID) and must
                    ' match the columns of mdtSources.
                    Dim rowToADD As datarow = mdtSources.NewRow()

                    rowToADD.Item(0) = _CurrentFolder
                    rowToADD.Item(1) = fi.Name
                    rowToADD.Item(2) = lArtist
                    rowToADD.Item(3) = lAlbum
                    rowToADD.Item(4) = lAlbumArtist
                    rowToADD.Item(5) = lReleaseArtistID
                    rowToADD.Item(6) = lReleaseID
                    rowToADD.Item(7) = lReleaseGroupID

                    ' If adding the row fails, the inner handler swallows the error and the loop
                    ' moves on to the next file.
                    mdtSources.Rows.Add(rowToADD)
                    System.Windows.Forms.Application.DoEvents()

                Catch ex As Exception

                End Try

            Catch ex As Exception
                Try


                    ' A tag read error shows one message box per file, and then the scan continues
                    ' with the next file.
                    XtraMessageBox.Show("Error: reading tags for File: " & fi.FullName & vbNewLine & ex.Message, "Error",
                           MessageBoxButtons.OK, MessageBoxIcon.Error)
                    If mLocalTagFile IsNot Nothing Then
                        mLocalTagFile.Dispose()
                    End If
                Catch ex1 As Exception

                End Try
            End Try

        Next
        ' The progress position is set to the count of folders that held supported files, not to
        ' the count of every folder visited.
        If lContainsAudio = True Then
            mNoOfFoldersProcessed += 1
            Try
                ProgressBarControl1.Position = mNoOfFoldersProcessed
                System.Windows.Forms.Application.DoEvents()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Uses the same folder scan as the tag reader, but the row holds the MediaInfo channel text in
    ''' column 5, while artist, album and album artist stay empty.
    ''' </summary>
    Private Sub ProcessSilentChannelsMediaFiles(ByVal pDirectory As DirectoryInfo)
        Dim mLocalTagFile As TagLib.File
        Dim lArtist As String = ""
        Dim lAlbum As String = ""
        Dim lAlbumArtist As String = ""

        If pDirectory.Name = "extrafanart" Then Exit Sub
        If mCancelProcessing Then Exit Sub

        _CurrentFolder = pDirectory.FullName
        Dim lContainsAudio As Boolean = False
        lblInfo.Text = "Processing folder: " & _CurrentFolder
        System.Windows.Forms.Application.DoEvents()
        Dim fs = pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name)
        For Each fi As FileInfo In fs
            If fi.Extension.Trim = "" OrElse Not mSupportedsForTagging.Contains(fi.Extension.Trim.ToLower) Then
                Continue For
            End If
            lContainsAudio = True
            lArtist = ""
            lAlbumArtist = ""
            lAlbum = ""

            Try
                Dim lChannels As String = ""
                Try
                    Using MI1 As New MediaInfo(fi.FullName)
                        ' This reads the Channel(s) field of the first audio stream as text; if
                        ' MediaInfo throws, lChannels stays empty and the row is still added.
                        lChannels = MI1.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name)
                    End Using
                Catch ex As Exception
                End Try
                Dim lstr As String = ""

                Dim cl As New SilentChannelChecker

                Try
                    Dim rowToADD As datarow = mdtSources.NewRow()

                    rowToADD.Item(0) = _CurrentFolder
                    rowToADD.Item(1) = fi.Name
                    rowToADD.Item(2) = lArtist
                    rowToADD.Item(3) = lAlbum
                    rowToADD.Item(4) = lAlbumArtist
                    rowToADD.Item(5) = lChannels
                    rowToADD.Item(6) = lstr
                    mdtSources.Rows.Add(rowToADD)
                    System.Windows.Forms.Application.DoEvents()

                Catch ex As Exception

                End Try

            Catch ex As Exception
                Try


                    XtraMessageBox.Show("Error: reading tags for File: " & fi.FullName & vbNewLine & ex.Message, "Error",
                           MessageBoxButtons.OK, MessageBoxIcon.Error)
                    If mLocalTagFile IsNot Nothing Then
                        mLocalTagFile.Dispose()
                    End If
                Catch ex1 As Exception

                End Try
            End Try

        Next
        If lContainsAudio = True Then
            mNoOfFoldersProcessed += 1
            Try
                ProgressBarControl1.Position = mNoOfFoldersProcessed
                System.Windows.Forms.Application.DoEvents()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks that the start folder exists, processes the whole tree under it, and reports when
    ''' done.
    ''' </summary>
    Public Sub StartProccessingMusicVideos(ByVal pFolderName As String)

        If Not Directory.Exists(pFolderName) Then
            XtraMessageBox.Show("Start Folder does Not exist", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim RootDirectory As New DirectoryInfo(pFolderName)
        ProcessMusicVideoDirectoryTree(RootDirectory)

        XtraMessageBox.Show("Finished Processing")

    End Sub

    ''' <summary>
    ''' Each folder's own files are handled before its subfolders, and subfolders are visited in
    ''' name order, depth first.
    ''' </summary>
    Private Sub ProcessMusicVideoDirectoryTree(ByVal pDirectory As DirectoryInfo)

        If mCancelProcessing Then Exit Sub

        ProcesssMusicVideoFiles(pDirectory)

        Try
            For Each subD As DirectoryInfo In pDirectory.GetDirectories().OrderBy(Function(x) x.Name)

                ' Hidden or system folders and $RECYCLE.BIN are skipped, together with everything
                ' beneath them.
                If (subD.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) <> 0 Then Continue For
                If subD.Name = "$RECYCLE.BIN" Then Continue For

                ProcessMusicVideoDirectoryTree(subD)
            Next
        Catch ex As Exception
            ' An exception while listing or recursing ends the loop for the remaining subfolders
            ' at this level, after the "error" message.
            XtraMessageBox.Show("error")
        End Try


    End Sub
    Private Sub ProcesssMusicVideoFiles(ByVal pDirectory As DirectoryInfo)
        Try
            For Each lFile As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
                System.Windows.Forms.Application.DoEvents()

                ' The comparison is exact and case-sensitive, so a file ending in ".MKV" is not
                ' processed.
                If lFile.Extension = ".m2ts" Or lFile.Extension = ".mkv" Or lFile.Extension = ".mp4" Then
                    ' The output name puts an X before the extension: C:\v\clip.mkv becomes
                    ' C:\v\clipX.mkv, and the clip starts at 0 seconds and runs for 30.
                    GetStartOfMedaiFile(lFile.FullName, String.Format("{0}X{1}", lFile.FullName.Substring(0, lFile.FullName.Length - lFile.Extension.Length), lFile.Extension), 0, 30)

                End If


            Next
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Builds an ffmpeg command line that copies part of a media file, starting at pStartTime
    ''' seconds, and hands it to _BGWorker.
    ''' </summary>
    Private Sub GetStartOfMedaiFile(
            ByVal pInpuFilePath As String,
            ByVal pOutputFileName As String,
            ByVal pStartTime As Single, ByVal pDuration As Single)

        Try

            ' ffmpeg asks before overwriting an existing output unless told otherwise, so any
            ' earlier output is deleted first.
            If System.IO.File.Exists(pOutputFileName) Then
                System.IO.File.Delete(pOutputFileName)
            End If

            Dim lComandString As String
            ' A positive duration adds -t; zero or a negative value copies from the start time to
            ' the end of the input.
            If pDuration > 0 Then
                ' With a start of 0 and a duration of 30, the arguments become: -ss 0 -i
                ' "C:\v\clip.mkv" -t 30 "C:\v\clipX.mkv".
                lComandString = "-ss " & pStartTime & " -i """ & pInpuFilePath & """ -t " & pDuration & " """ & pOutputFileName & """"
                _BGWorker.RunExeInBackGround("ffmpeg.exe", lComandString)
            Else
                lComandString = "-ss " & pStartTime & " -i """ & pInpuFilePath & """ """ & pOutputFileName & """"
                _BGWorker.RunExeInBackGround("ffmpeg.exe", lComandString)
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error in ffmpeg Split: " & ex.Message)
        End Try

    End Sub

End Class
