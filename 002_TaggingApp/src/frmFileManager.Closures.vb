' Holds the captured state for deferred work on frmFileManager's data tables and for its throttled
' async folder scans. The row holders carry a DataRow, or a shared row array plus an index, and
' one method adds or removes that row in _mdtFolders, _mdtFiles, _mdtVideoFiles or
' _mdtEpisodeFiles. The scan holders pair one path, source or folder with a parent object that
' owns a shared SemaphoreSlim. Each async method awaits the form's work and then releases one slot
' in Finally, so the caller must take a slot before starting it. Copy constructors copy only the
' per-item values and never the form or parent reference, which must be set afterwards; a Nothing
' argument leaves all fields at their defaults.
Option Compare Text

Imports System.IO
Imports System.Threading
Imports MMHDatabase
Imports VelsaVo

Partial Public Class frmFileManager
	Inherits DevExpress.XtraEditors.XtraForm

	Partial Friend NotInheritable Class TVSeriesRowClosure
		''' <summary>
		''' FolderInfoState and its FolderInfo must be set before FillTVSeriesRow runs, or the With
		''' block fails on Nothing.
		''' </summary>
		Public Row As DataRow, FolderInfoState As FolderInfoClosure

		''' <summary>
		''' Writes the folder's values into existing columns of Row by name; a column missing from
		''' the row's table throws ArgumentException. The row is only filled here and is not added
		''' to any table.
		''' </summary>
		Friend Sub FillTVSeriesRow()
			With FolderInfoState.FolderInfo
				' Stores the whole TVSeries object alongside the separate columns copied from it
				' below.
				Row("TVSeries") = .TVSeries
				Row("Episodes") = .TVSeries.Episodes
				Row("Genre") = .TVSeries.Genre
				Row("Cast") = .TVSeries.Cast
				Row("IMDB") = .TVSeries.IMDB
				Row("Plot") = .TVSeries.Plot
				Row("NFOinfo") = .TVSeries.NFOinfo
				' Runtime is stored as the integer GetInt makes from Duration, not as Duration
				' itself.
				Row("Runtime") = GetInt(.Duration)
				Row("Video") = .Video
				Row("Audio") = .Audio
				Row("Media") = .Media
				Row("Folder") = .Folder
				Row("Source") = .Source
				Row("Date") = .DateInfo
				Row("MediaSize") = .MediaSize
				Row("Poster") = .Poster
				Row("PosterSize") = .PosterSize
				Row("FanartSize") = .FanartSize
				Row("HashCode") = .HashCodeForFolder
			End With
		End Sub
	End Class


	Friend NotInheritable Class FolderRowAddClosure
		Public Row As DataRow, FolderInfoState As FolderInfoClosure

		Friend Sub AddFolderRow()
			' A DataRow can belong to one table only once, so adding the same Row twice, or a row
			' created for another table, throws.
			FolderInfoState.FileManager._mdtFolders.Rows.Add(Row)
		End Sub
	End Class

	Friend NotInheritable Class VideoFileRowsClosure
		''' <summary>
		''' The Rows array is shared by every VideoFileRemoveClosure that points here through
		''' RowsState, so each remover takes its row from the same snapshot.
		''' </summary>
		Public Rows() As DataRow, FileManager As frmFileManager

		Public Sub New(ByVal arg0 As VideoFileRowsClosure)
			If arg0 IsNot Nothing Then
				Rows = arg0.Rows
			End If
		End Sub
	End Class

	Friend NotInheritable Class VideoFileRemoveClosure
		Public Index As Integer, RowsState As VideoFileRowsClosure

		Public Sub New(ByVal arg0 As VideoFileRemoveClosure)
			If arg0 IsNot Nothing Then
				Index = arg0.Index
			End If
		End Sub

		Friend Sub RemoveVideoFileRow()
			' Index must be a valid index into the shared array.
			RowsState.FileManager._mdtVideoFiles.Rows.Remove(RowsState.Rows(Index))
		End Sub
	End Class

	Friend NotInheritable Class EpisodeRowsClosure
		Public Rows() As DataRow, FileManager As frmFileManager

		Public Sub New(ByVal arg0 As EpisodeRowsClosure)
			If arg0 IsNot Nothing Then
				Rows = arg0.Rows
			End If
		End Sub
	End Class

	Friend NotInheritable Class EpisodeRemoveClosure
		Public Index As Integer, RowsState As EpisodeRowsClosure

		Public Sub New(ByVal arg0 As EpisodeRemoveClosure)
			If arg0 IsNot Nothing Then
				Index = arg0.Index
			End If
		End Sub

		Friend Sub RemoveEpisodeRow()
			' Works like RemoveVideoFileRow but on the episode table; an Index outside Rows throws
			' before anything is removed.
			RowsState.FileManager._mdtEpisodeFiles.Rows.Remove(RowsState.Rows(Index))
		End Sub
	End Class

	Friend NotInheritable Class FileRowAddClosure
		Public Row As DataRow, FileManager As frmFileManager

		Friend Sub AddFileRow()
			FileManager._mdtFiles.Rows.Add(Row)
		End Sub
	End Class

	Friend NotInheritable Class VideoFileRowAddClosure
		Public Row As DataRow, FileManager As frmFileManager

		Friend Sub AddVideoFileRow()
			FileManager._mdtVideoFiles.Rows.Add(Row)
		End Sub
	End Class

	Friend NotInheritable Class EpisodeRowAddClosure
		Public Row As DataRow, FileManager As frmFileManager

		Friend Sub AddEpisodeRow()
			FileManager._mdtEpisodeFiles.Rows.Add(Row)
		End Sub
	End Class

	Friend NotInheritable Class FolderScanClosure
		Public FolderPath As String, ThrottleState As FolderScanThrottleClosure

		Public Sub New(ByVal arg0 As FolderScanClosure)
			If arg0 IsNot Nothing Then
				FolderPath = arg0.FolderPath
			End If
		End Sub

		Friend Async Function ScanFolderAsync() As Task
			Try
				' The same path is passed both as a DirectoryInfo and as a string.
				Await ThrottleState.FileManager.GetFoldersToProcessAsync(New DirectoryInfo(FolderPath), FolderPath)
			Finally
				ThrottleState.Throttle.Release()
			End Try
		End Function
	End Class

	Friend NotInheritable Class FolderScanThrottleClosure
		''' <summary>
		''' One semaphore shared through ThrottleState by every FolderScanClosure of a scan,
		''' limiting how many folder scans run at once.
		''' </summary>
		Public Throttle As SemaphoreSlim, FileManager As frmFileManager

		Public Sub New(ByVal arg0 As FolderScanThrottleClosure)
			If arg0 IsNot Nothing Then
				Throttle = arg0.Throttle
			End If
		End Sub
	End Class

	Friend NotInheritable Class SourceProcessClosure
		Public Source As String, SourcesState As SourcesThrottleClosure

		Public Sub New(ByVal arg0 As SourceProcessClosure)
			If arg0 IsNot Nothing Then
				Source = arg0.Source
			End If
		End Sub

		''' <summary>
		''' The slot in Throttle is released in Finally, even when processing the source fails.
		''' </summary>
		Friend Async Function ProcessSourceAsync() As Task
			Try
				' TasksPerSource is passed on, so the source's own folder work gets its own limit,
				' separate from this per-source throttle.
				Await SourcesState.FileManager.ProcessMediaDirectoriesForSourceAsync(Source, SourcesState.TasksPerSource)
			Finally
				SourcesState.Throttle.Release()
			End Try
		End Function
	End Class

	Friend NotInheritable Class SourcesThrottleClosure
		Public TasksPerSource As Integer, Throttle As SemaphoreSlim

		Public FileManager As frmFileManager

		Public Sub New(ByVal arg0 As SourcesThrottleClosure)
			If arg0 IsNot Nothing Then
				TasksPerSource = arg0.TasksPerSource
				Throttle = arg0.Throttle
			End If
		End Sub
	End Class

	Friend NotInheritable Class SourceFoldersClosure
		Public Source As String, Throttle As SemaphoreSlim, FileManager As frmFileManager

		Public Sub New(ByVal arg0 As SourceFoldersClosure)
			If arg0 IsNot Nothing Then
				Source = arg0.Source
				Throttle = arg0.Throttle
			End If
		End Sub

		Friend Function IsFromSource(ByVal x As clsFolderToProcess) As Boolean
			' Ordinal comparison is case-sensitive, unlike = under Option Compare Text, so
			' "D:\Media" does not match "d:\media".
			Return x.SoureFolder.Equals(Source, StringComparison.Ordinal)
		End Function
	End Class

	Friend NotInheritable Class FolderProcessClosure
		Public Folder As clsFolderToProcess, SourceState As SourceFoldersClosure

		Public Sub New(ByVal arg0 As FolderProcessClosure)
			If arg0 IsNot Nothing Then
				Folder = arg0.Folder
			End If
		End Sub

		''' <summary>
		''' Processes one queued folder. The slot taken from Throttle is released in Finally, so a failed
		''' scan or a Nothing result still lets the next waiting folder start.
		''' </summary>
		Friend Async Function ProcessFolderAsync() As Task
			Try
				' The folder's values are read into locals before the await.
				Dim folderDir As DirectoryInfo = Folder.Directory
				Dim sourceFolder As String = Folder.SoureFolder
				Dim folderHash As String = Folder.HashCode
				Dim folderInfo As clsMediaFolderInfo
				' A new processor is built for each folder with the form's current codec settings,
				' so processors share no state between concurrent tasks.
				folderInfo = Await (New clsMediaFileFolderProcessor() With {
					.GetCodecInfo = SourceState.FileManager.mGetCodecInfo,
					.GetCodecForFirstMediaFileOnly = SourceState.FileManager.mGetCodecForFirstMediaFileOnly
				}).ProcessFolderFilesAsync(folderDir, SourceState.FileManager.mMEDIATYPE_MODE, sourceFolder, SourceState.FileManager._AddFolderMediaFilesToGrid)
				' oDRLock serializes every table addition from concurrent folder tasks; a Nothing
				' result adds nothing, but the slot is still released.
				SyncLock SourceState.FileManager.oDRLock
					If folderInfo IsNot Nothing Then
						folderInfo.HashCodeForFolder = folderHash
						' Option Compare Text makes these cases ignore letter case; a mode
						' matching none of them adds no rows.
						Select Case SourceState.FileManager.mMEDIATYPE_MODE
							' Movie folders get no key from mFolderCount, unlike the modes below.
							Case "Movies"
								SourceState.FileManager.AddMovieFolderInfo(folderInfo, False)
							Case "Music"
								Dim mFKey As Integer
								' Incrementing mFolderCount and adding the folder happen under
								' oKeyLock, so each folder gets a distinct key; with mFolderCount
								' at 4, this folder takes key 5 and its tracks below are added
								' with key 5.
								SyncLock SourceState.FileManager.oKeyLock
									SourceState.FileManager.mFolderCount += 1
									mFKey = SourceState.FileManager.mFolderCount
									folderInfo.AlbumKey = mFKey
									SourceState.FileManager.AddAlbumFolderInfo(folderInfo, False)
								End SyncLock
								' Track rows are added after oKeyLock is released but still under
								' oDRLock, in track order.
								If SourceState.FileManager._AddFolderMediaFilesToGrid Then
									For Each pt As MusicTrackProperties In folderInfo.AlbumProperties.TrackList.OrderBy(Function(x) x.Track)
										SourceState.FileManager.AddTrackInfo(mFKey, pt.FileName, pt.Title, pt.Artist, folderInfo.AlbumProperties.Album, pt.Audio, "", pt.DateInfo, pt.Duration)
									Next
								End If
							Case "Music Videos"
								Dim mFKey As Integer
								SyncLock SourceState.FileManager.oKeyLock
									SourceState.FileManager.mFolderCount += 1
									mFKey = SourceState.FileManager.mFolderCount
									folderInfo.FolderKey = mFKey
									SourceState.FileManager.AddMusicVideoFolderInfo(folderInfo, False)
								End SyncLock
								If SourceState.FileManager._AddFolderMediaFilesToGrid Then
									For Each pt As MusicTrackProperties In folderInfo.AlbumProperties.TrackList.OrderBy(Function(x) x.Track)
										SourceState.FileManager.AddFileInfo(mFKey, pt.FileName, pt.Video, pt.Audio, pt.DateInfo, pt.Duration, pt.Title)
									Next
								End If
							Case "TV Series"
								Dim mFKey As Integer
								SyncLock SourceState.FileManager.oKeyLock
									SourceState.FileManager.mFolderCount += 1
									mFKey = SourceState.FileManager.mFolderCount
									folderInfo.FolderKey = mFKey
									SourceState.FileManager.AddTVSeriesFolderInfo(folderInfo, False)
								End SyncLock
								If SourceState.FileManager._AddFolderMediaFilesToGrid Then
									' Episodes are added in file name order, each linked to the
									' series folder by mFKey.
									For Each pt As EpisodeProperties In folderInfo.TVSeries.EpisodesList.OrderBy(Function(x) x.FileName)
										SourceState.FileManager.AddEpisodeInfo(mFKey, pt)
									Next
								End If
						End Select
					End If
				End SyncLock
			Finally
				' Runs whether processing succeeded, threw, or gave Nothing, so a failed folder
				' never keeps a slot.
				SourceState.Throttle.Release()
			End Try
		End Function
	End Class

	Partial Friend NotInheritable Class DatabaseFolderClosure
		''' <summary>
		''' FileManagerState is not copied by the constructor and must be set separately.
		''' </summary>
		Public Folder As clsFolderInDatabase, FileManagerState As DatabaseFoldersClosure

		Public Sub New(ByVal arg0 As DatabaseFolderClosure)
			If arg0 IsNot Nothing Then
				Folder = arg0.Folder
			End If
		End Sub
	End Class

End Class
