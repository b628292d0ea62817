' Copies common metadata tags from one audio file to another using TagLib. CopyTags reads the
' source tag first and returns quietly if the source is .mkv or .mka or cannot be opened. It then
' assigns selected fields onto the destination tag and saves it. Every error is swallowed, so
' callers get no signal of whether tags were written.
Imports System.IO
Imports TagLib
Module modTagging

    Public Sub CopyTags(pSourceFile As String, pDestinationFile As String, Optional pRemoveReplayGain As Boolean = False)

        Dim lSourceTag As Tag
        Dim lSourceFile As FileInfo = New FileInfo(pSourceFile)
        ' for now do not do tagging with mkv/mka files due to validation failure
        If lSourceFile.Extension.ToLower = ".mkv" Or lSourceFile.Extension.ToLower = ".mka" Then Return
        Try
            Using lSource As TagLib.File = TagLib.File.Create(pSourceFile)
                ' The tag object is kept after the source file is disposed, and its values are
                ' read below.
                lSourceTag = lSource.Tag
            End Using
        Catch ex As Exception
            Return
        End Try

        Try
            Using lDest As TagLib.File = TagLib.File.Create(pDestinationFile)
                With lDest.Tag
                    .Performers = lSourceTag.Performers
                    .AlbumArtists = lSourceTag.AlbumArtists
                    .Album = lSourceTag.Album
                    .Title = lSourceTag.Title
                    ' Year, the disc subtitle and the MusicBrainz ids each sit in their own Try,
                    ' so a failure there does not stop later fields or the save; within the
                    ' MusicBrainz block, a failure skips the ids after it.
                    Try
                        .Year = lSourceTag.Year
                    Catch ex As Exception

                    End Try

                    .Genres = lSourceTag.Genres
                    .Comment = lSourceTag.Comment
                    .Disc = lSourceTag.Disc
                    .DiscCount = lSourceTag.DiscCount
                    .Track = lSourceTag.Track
                    .TrackCount = lSourceTag.TrackCount

                    .RemixedBy = lSourceTag.RemixedBy
                    Try
                        .SetDiscSubtitle(GetString(lSourceTag.DiscSubtitle))
                    Catch ex As Exception

                    End Try
                    Try
                        .MusicBrainzArtistId = GetString(lSourceTag.MusicBrainzArtistId)
                        .MusicBrainzReleaseGroupId = GetString(lSourceTag.MusicBrainzReleaseGroupId)
                        .MusicBrainzReleaseId = GetString(lSourceTag.MusicBrainzReleaseId)
                    Catch ex As Exception

                    End Try

                End With
                ' Assignments only change the tag in memory; if an unguarded assignment throws
                ' first, Save is skipped and nothing is written to the destination.
                lDest.Save()
            End Using
        Catch ex As Exception
        End Try


    End Sub
End Module
