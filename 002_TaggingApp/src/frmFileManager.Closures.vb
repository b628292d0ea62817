Option Compare Text

Imports System.IO
Imports System.Threading
Imports MMHDatabase
Imports VelsaVo

Partial Public Class frmFileManager
	Inherits DevExpress.XtraEditors.XtraForm

	Partial Friend NotInheritable Class gx
		Public bth As DataRow, bti As gw

		Friend Sub btj()
			With bti.btd
				bth("TVSeries") = .TVSeries
				bth("Episodes") = .TVSeries.Episodes
				bth("Genre") = .TVSeries.Genre
				bth("Cast") = .TVSeries.Cast
				bth("IMDB") = .TVSeries.IMDB
				bth("Plot") = .TVSeries.Plot
				bth("NFOinfo") = .TVSeries.NFOinfo
				' Duration is converted with GetInt before it is stored.
				bth("Runtime") = GetInt(.Duration)
				bth("Video") = .Video
				bth("Audio") = .Audio
				bth("Media") = .Media
				bth("Folder") = .Folder
				bth("Source") = .Source
				bth("Date") = .DateInfo
				bth("MediaSize") = .MediaSize
				bth("Poster") = .Poster
				bth("PosterSize") = .PosterSize
				bth("FanartSize") = .FanartSize
				bth("HashCode") = .HashCodeForFolder
			End With
		End Sub
	End Class


	Friend NotInheritable Class gy
		Public btk As DataRow, btl As gw

		Friend Sub btm()
			btl.bte._mdtFolders.Rows.Add(btk)
		End Sub
	End Class

	Friend NotInheritable Class gz
		Public btn() As DataRow, bto As frmFileManager

		''' <summary>
		''' Only the array reference is copied, so both instances share the same row array.
		''' </summary>
		Public Sub New(ByVal arg0 As gz)
			If arg0 IsNot Nothing Then
				btn = arg0.btn
			End If
		End Sub
	End Class

	Friend NotInheritable Class ha
		Public btp As Integer, btq As gz

		Public Sub New(ByVal arg0 As ha)
			If arg0 IsNot Nothing Then
				btp = arg0.btp
			End If
		End Sub

		Friend Sub btr()
			' btp must be a valid index into the shared array.
			btq.bto._mdtVideoFiles.Rows.Remove(btq.btn(btp))
		End Sub
	End Class

	Friend NotInheritable Class hb
		Public bts() As DataRow, btt As frmFileManager

		Public Sub New(ByVal arg0 As hb)
			If arg0 IsNot Nothing Then
				bts = arg0.bts
			End If
		End Sub
	End Class

	Friend NotInheritable Class hc
		Public btu As Integer, btv As hb

		Public Sub New(ByVal arg0 As hc)
			If arg0 IsNot Nothing Then
				btu = arg0.btu
			End If
		End Sub

		Friend Sub btw()
			btv.btt._mdtEpisodeFiles.Rows.Remove(btv.bts(btu))
		End Sub
	End Class

	Friend NotInheritable Class hd
		Public btx As DataRow, bty As frmFileManager

		Friend Sub btz()
			bty._mdtFiles.Rows.Add(btx)
		End Sub
	End Class

	Friend NotInheritable Class he
		Public bua As DataRow, bub As frmFileManager

		Friend Sub buc()
			bub._mdtVideoFiles.Rows.Add(bua)
		End Sub
	End Class

	Friend NotInheritable Class hf
		Public bud As DataRow, bue As frmFileManager

		Friend Sub buf()
			bue._mdtEpisodeFiles.Rows.Add(bud)
		End Sub
	End Class

	Friend NotInheritable Class hg
		Public bug As String, buh As hh

		Public Sub New(ByVal arg0 As hg)
			If arg0 IsNot Nothing Then
				bug = arg0.bug
			End If
		End Sub

		''' <summary>
		''' The semaphore slot is released in Finally, even when the scan throws.
		''' </summary>
		Friend Async Function bui() As Task
			Try
				' The same path is passed both as the directory to scan and as its source folder.
				Await buh.buk.GetFoldersToProcessAsync(New DirectoryInfo(bug), bug)
			Finally
				buh.buj.Release()
			End Try
		End Function
	End Class

	Friend NotInheritable Class hh
		Public buj As SemaphoreSlim, buk As frmFileManager

		Public Sub New(ByVal arg0 As hh)
			If arg0 IsNot Nothing Then
				buj = arg0.buj
			End If
		End Sub
	End Class

	Friend NotInheritable Class hi
		Public bul As String, bum As hj

		Public Sub New(ByVal arg0 As hi)
			If arg0 IsNot Nothing Then
				bul = arg0.bul
			End If
		End Sub

		''' <summary>
		''' The slot in bup is released in Finally, even when processing the source fails.
		''' </summary>
		Friend Async Function bun() As Task
			Try
				Await bum.buq.ProcessMediaDirectoriesForSourceAsync(bul, bum.buo)
			Finally
				bum.bup.Release()
			End Try
		End Function
	End Class

	Friend NotInheritable Class hj
		Public buo As Integer, bup As SemaphoreSlim

		Public buq As frmFileManager

		Public Sub New(ByVal arg0 As hj)
			If arg0 IsNot Nothing Then
				buo = arg0.buo
				bup = arg0.bup
			End If
		End Sub
	End Class

	Friend NotInheritable Class hk
		Public bur As String, bus As SemaphoreSlim, but As frmFileManager

		Public Sub New(ByVal arg0 As hk)
			If arg0 IsNot Nothing Then
				bur = arg0.bur
				bus = arg0.bus
			End If
		End Sub

		Friend Function buu(ByVal x As clsFolderToProcess) As Boolean
			' The ordinal comparison is exact and case-sensitive, overriding Option Compare Text.
			Return x.SoureFolder.Equals(bur, StringComparison.Ordinal)
		End Function
	End Class

	Friend NotInheritable Class hl
		Public buv As clsFolderToProcess, buw As hk

		Public Sub New(ByVal arg0 As hl)
			If arg0 IsNot Nothing Then
				buv = arg0.buv
			End If
		End Sub

		''' <summary>
		''' Processes one queued folder. The slot taken from bus is released in Finally, so a failed
		''' scan or a Nothing result still lets the next waiting folder start.
		''' </summary>
		Friend Async Function bux() As Task
			Try
				Dim folderDir As DirectoryInfo = buv.Directory
				Dim sourceFolder As String = buv.SoureFolder
				Dim folderHash As String = buv.HashCode
				Dim folderInfo As clsMediaFolderInfo
				folderInfo = Await (New clsMediaFileFolderProcessor() With {
					.GetCodecInfo = buw.but.mGetCodecInfo,
					.GetCodecForFirstMediaFileOnly = buw.but.mGetCodecForFirstMediaFileOnly
				}).ProcessFolderFilesAsync(folderDir, buw.but.mMEDIATYPE_MODE, sourceFolder, buw.but._AddFolderMediaFilesToGrid)
				' All grid rows are added under oDRLock, so parallel folder tasks never write to
				' the tables at once. A Nothing result adds no rows at all.
				SyncLock buw.but.oDRLock
					If folderInfo IsNot Nothing Then
						folderInfo.HashCodeForFolder = folderHash
						' Option Compare Text makes these mode names match regardless of case. Any
						' other mode adds nothing.
						Select Case buw.but.mMEDIATYPE_MODE
							Case "Movies"
								buw.but.AddMovieFolderInfo(folderInfo, False)
							Case "Music"
								Dim mFKey As Integer
								' The increment, the read and the parent row insert share
								' oKeyLock, so each folder gets its own key. For example, the
								' third folder to finish gets 3, and its row exists before any
								' track row uses that key.
								SyncLock buw.but.oKeyLock
									buw.but.mFolderCount += 1
									mFKey = buw.but.mFolderCount
									folderInfo.AlbumKey = mFKey
									buw.but.AddAlbumFolderInfo(folderInfo, False)
								End SyncLock
								' Child rows are tied to their parent folder only through mFKey.
								If buw.but._AddFolderMediaFilesToGrid Then
									' Tracks are added in track-number order, not in the order
									' they were scanned.
									For Each pt As MusicTrackProperties In folderInfo.AlbumProperties.TrackList.OrderBy(Function(x) x.Track)
										buw.but.AddTrackInfo(mFKey, pt.FileName, pt.Title, pt.Artist, folderInfo.AlbumProperties.Album, pt.Audio, "", pt.DateInfo, pt.Duration)
									Next
								End If
							Case "Music Videos"
								Dim mFKey As Integer
								SyncLock buw.but.oKeyLock
									buw.but.mFolderCount += 1
									mFKey = buw.but.mFolderCount
									folderInfo.FolderKey = mFKey
									buw.but.AddMusicVideoFolderInfo(folderInfo, False)
								End SyncLock
								If buw.but._AddFolderMediaFilesToGrid Then
									For Each pt As MusicTrackProperties In folderInfo.AlbumProperties.TrackList.OrderBy(Function(x) x.Track)
										buw.but.AddFileInfo(mFKey, pt.FileName, pt.Video, pt.Audio, pt.DateInfo, pt.Duration, pt.Title)
									Next
								End If
							Case "TV Series"
								Dim mFKey As Integer
								SyncLock buw.but.oKeyLock
									buw.but.mFolderCount += 1
									mFKey = buw.but.mFolderCount
									folderInfo.FolderKey = mFKey
									buw.but.AddTVSeriesFolderInfo(folderInfo, False)
								End SyncLock
								If buw.but._AddFolderMediaFilesToGrid Then
									' Episodes are added in file-name order.
									For Each pt As EpisodeProperties In folderInfo.TVSeries.EpisodesList.OrderBy(Function(x) x.FileName)
										buw.but.AddEpisodeInfo(mFKey, pt)
									Next
								End If
						End Select
					End If
				End SyncLock
			Finally
				buw.bus.Release()
			End Try
		End Function
	End Class

	Partial Friend NotInheritable Class hm
		Public buy As clsFolderInDatabase, buz As hn

		Public Sub New(ByVal arg0 As hm)
			If arg0 IsNot Nothing Then
				buy = arg0.buy
			End If
		End Sub
	End Class

End Class
