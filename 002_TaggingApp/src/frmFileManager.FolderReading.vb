Option Compare Text

Imports System.IO
Imports System.Threading
Imports MMHDatabase
Imports VelsaVo

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Closure state for a folder row being filled from its folder info (see TVSeriesRowClosure, FolderRowAddClosure).
    ''' </summary>
    Friend NotInheritable Class FolderInfoClosure
        Public FolderInfo As clsMediaFolderInfo, FileManager As frmFileManager

        Public Sub New()
        End Sub

        Public Sub New(ByVal arg0 As FolderInfoClosure)
            If arg0 IsNot Nothing Then
                FolderInfo = arg0.FolderInfo
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Closure state for a database folder being checked (see DatabaseFolderClosure).
    ''' </summary>
    Friend NotInheritable Class DatabaseFoldersClosure
        Public FileManager As frmFileManager

        Public Sub New()
        End Sub

        Public Sub New(ByVal arg0 As DatabaseFoldersClosure)
            If arg0 IsNot Nothing Then
                FileManager = arg0.FileManager
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Reads one new folder's media files and adds the folder, and with
    ''' _AddFolderMediaFilesToGrid its tracks, episodes or files, to the grid and database under a
    ''' new key.
    ''' </summary>
    Private Async Function ProcessMediaFilesForFolderAsync(pFolder As clsFolderToProcess) As Task(Of Boolean)
        Dim lFolderInfo As clsMediaFolderInfo = Await ReadFolderInfoAsync(pFolder.Directory, pFolder.SoureFolder)
        If lFolderInfo Is Nothing Then Return False
        lFolderInfo.HashCodeForFolder = pFolder.HashCode
        SyncLock oDRLock
            AddFolderInfoToGrid(lFolderInfo, 0)
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Re-reads a folder already in the database whose media files changed, and replaces its row
    ''' (and its tracks, episodes or files) keeping the folder's key.
    ''' </summary>
    Private Async Function ProcessMediaFilesForFolderAsync(pFolder As clsFolderInDatabase) As Task(Of Boolean)
        Dim lFolderInfo As clsMediaFolderInfo = Await ReadFolderInfoAsync(New DirectoryInfo(pFolder.Folder), pFolder.SoureFolder)
        If lFolderInfo Is Nothing Then Return False
        lFolderInfo.HashCodeForFolder = pFolder.HashCode
        lFolderInfo.ID = pFolder.ID
        SyncLock oDRLock
            Select Case mMEDIATYPE_MODE
                Case "Movies"
                    AddMovieFolderInfo(lFolderInfo, True)
                Case "Music"
                    AddFolderInfoToGrid(lFolderInfo, AddAlbumFolderInfo(lFolderInfo, True))
                    UpdateAlbumInDatabase(lFolderInfo)
                Case "Music Videos"
                    AddFolderInfoToGrid(lFolderInfo, AddMusicVideoFolderInfo(lFolderInfo, True))
                    UpdateMusicVideoInDatabase(lFolderInfo)
                Case "TV Series"
                    AddFolderInfoToGrid(lFolderInfo, AddTVSeriesFolderInfo(lFolderInfo, True))
            End Select
        End SyncLock
        Return True
    End Function

    Private Async Function ReadFolderInfoAsync(pDirectory As DirectoryInfo, pSourceFolder As String) As Task(Of clsMediaFolderInfo)
        If pDirectory Is Nothing OrElse Not pDirectory.Exists Then Return Nothing
        Dim lProcessor As New clsMediaFileFolderProcessor() With {
            .GetCodecInfo = mGetCodecInfo,
            .GetCodecForFirstMediaFileOnly = mGetCodecForFirstMediaFileOnly
        }
        Return Await lProcessor.ProcessFolderFilesAsync(pDirectory, mMEDIATYPE_MODE, pSourceFolder, _AddFolderMediaFilesToGrid)
    End Function

    ''' <summary>
    ''' Adds the folder's row and its children for the current media type. pKey 0 takes the next
    ''' folder key; another value reuses a key freed by a replaced row.
    ''' </summary>
    Private Sub AddFolderInfoToGrid(pFolderInfo As clsMediaFolderInfo, pKey As Integer)
        If mMEDIATYPE_MODE = "Movies" Then
            AddMovieFolderInfo(pFolderInfo, False)
            Return
        End If

        Dim lKey As Integer = pKey
        If lKey = 0 Then
            SyncLock oKeyLock
                mFolderCount += 1
                lKey = mFolderCount
            End SyncLock
        End If

        Select Case mMEDIATYPE_MODE
            Case "Music"
                pFolderInfo.AlbumKey = lKey
                AddAlbumFolderInfo(pFolderInfo, False)
                If _AddFolderMediaFilesToGrid Then
                    For Each pt As MusicTrackProperties In pFolderInfo.AlbumProperties.TrackList.OrderBy(Function(x) x.Track)
                        AddTrackInfo(lKey, pt.FileName, pt.Title, pt.Artist, pFolderInfo.AlbumProperties.Album, pt.Audio, "", pt.DateInfo, pt.Duration)
                    Next
                End If
            Case "Music Videos"
                pFolderInfo.FolderKey = lKey
                AddMusicVideoFolderInfo(pFolderInfo, False)
                If _AddFolderMediaFilesToGrid Then
                    For Each pt As MusicTrackProperties In pFolderInfo.AlbumProperties.TrackList.OrderBy(Function(x) x.Track)
                        AddFileInfo(lKey, pt.FileName, pt.Video, pt.Audio, pt.DateInfo, pt.Duration, pt.Title)
                    Next
                End If
            Case "TV Series"
                pFolderInfo.FolderKey = lKey
                AddTVSeriesFolderInfo(pFolderInfo, False)
                If _AddFolderMediaFilesToGrid Then
                    For Each pt As EpisodeProperties In pFolderInfo.TVSeries.EpisodesList.OrderBy(Function(x) x.FileName)
                        AddEpisodeInfo(lKey, pt)
                    Next
                End If
        End Select
    End Sub
End Class
