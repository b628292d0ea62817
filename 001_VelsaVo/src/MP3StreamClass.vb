Imports System.IO
Imports System.Threading.Tasks

Public Class clsMKVAlbumTags

    Dim mChapterTags As New List(Of clsMKVChapterTags)


    Public Property Title As String = ""
    Public Property Artist As String = ""               'this is the singer in the media file
    Public Property AlbumArtist As String = ""          'this is the compilation album name (and tag)
    Public Property Year As String = ""
    Public Property Genre As String = ""
    Public Property Comment As String = ""                      'can be used for any comment we want. Used to store the number of parts in the file

    Public Property Remixed As String = ""
    Public Property MUSICBRAINZ_ARTISTID As String = ""          'tag lyra4:  MUSICBRAINZ_ARTISTID
    Public Property MUSICBRAINZ_ALBUMARTISTID As String = ""     'tag lyra4:  MUSICBRAINZ_ALBUMARTISTID name is same as tag name in lyra
    Public Property MUSICBRAINZ_ALBUMID As String = ""           'tag lyra4:  MUSICBRAINZ_ALBUMID
    Public Property MUSICBRAINZ_RELEASEGROUPID As String = ""    'tag lyra4:  MUSICBRAINZ_RELEASEGROUPID
    Public Property DATE_RECORDED As String = ""

    Public Property Disc As String = ""
    Public Property DiscCount As String = ""
    Public Property DiscSubTitle As String = ""

    ''' <summary>
    ''' Stays Nothing until cover art is assigned.
    ''' </summary>
    Public Property CoverArt As Byte()

    Public Property Duration As String = ""

    'Tag lyra2:  Comment  - this is general file comments
    'Tag lyra6:  comment - this tag holds the gainapplied if adjusted using myAudio.normalize... there can be a line break \n at start.


    Public Property MKVFileHasExistingTags As Boolean = False 'flag to indicate that the file has existing tags

    Public Property TOTAL_PARTS As Integer  'this number read from the Comment tag. This is more correct as we could be either wrongly calculating the FileDurationTotalMins if some tracks are missing

    ''' <summary>
    ''' Returns the internal list itself, so callers add and remove chapters on it directly.
    ''' </summary>
    Public ReadOnly Property Chapters As List(Of clsMKVChapterTags)
        Get
            Return mChapterTags
        End Get
    End Property

End Class

Public Class clsMKVChapterTags



    Public Property ChapterUID As String = ""
    Public Property ChapterNo As Integer
    ' Values from tag [SongName]
    Public Property Title As String = ""
    Public Property Artist As String = ""               'the title of the artist in the chapter (song)

    Public Property MUSICBRAINZ_ARTISTID As String = ""          'tag lyra4:  MUSICBRAINZ_ARTISTID
    Public Property MUSICBRAINZ_TRACKID As String = ""          'tag lyra4:  MUSICBRAINZ_TRACKID

    ' Values of audio file segment (these are in seconds)
    Public Property StartTime As Decimal = 0
    Public Property EndTime As Decimal = 0
    Public Property Duration As Decimal = 0

End Class
Public Class clsMKVtagging

    ''' <summary>
    ''' WriteLine writes through this field, so one instance writes only one tag file at a time.
    ''' </summary>
    Dim objWriter As StreamWriter
    Dim objReader As StreamReader


    Public Event ErrorEvent(pErrorMsg As String)


    ''' <summary>
    ''' Returns True once the tool calls are made, and False on any exception while writing the
    ''' file. Tool errors come through ErrorEvent instead.
    ''' </summary>
    Public Function UpdateMKVAudioTags(pMediaFileFullName As String,
                                       pTrack As String, pAlbumArtist As String, pAlbumName As String, pArtistName As String, pSongTitle As String,
                                            pYear As String, pGenre As String, Optional pComment As String = "", Optional pTagAlbumArt As Boolean = False)

        Dim objInfo As New System.IO.FileInfo(pMediaFileFullName)
        Dim mDirectory As String = objInfo.Directory.FullName
        Dim mMediaFileExtension As String = (objInfo.Extension).ToLower
        Dim mMediaFileNameOnly As String = objInfo.Name

        ' The tag file sits next to the media file with the extension swapped, e.g. C:\m\song.mka
        ' gives C:\m\song.xml. Any file of that name there is overwritten and then deleted.
        Dim mMKVAudioTagsFullName As String = IO.Path.Combine(mDirectory, IO.Path.ChangeExtension(mMediaFileNameOnly, ".xml"))

        Try
            ' AppendText would add to an old file of this name, so it is deleted first to start
            ' from an empty tag file.
            If System.IO.File.Exists(mMKVAudioTagsFullName) = True Then
                System.IO.File.Delete(mMKVAudioTagsFullName)
            End If

            objWriter = System.IO.File.AppendText(mMKVAudioTagsFullName)

            WriteLine("<?xml version=""1.0""?>")
            WriteLine("<!-- <!DOCTYPE Tags SYSTEM ""matroskatags.dtd""> -->")
            WriteLine("<Tags>")
            WriteLine(" <Tag>")             'this is the album name and artist
            WriteLine("   <Targets>")
            WriteLine("     <TargetTypeValue>50</TargetTypeValue>")       '50 - album , 30 - track 
            WriteLine("   </Targets>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>TITLE</Name>")
            ' Escape turns & < > " ' into entities so values like "Simon & Garfunkel" keep the XML
            ' valid.
            WriteLine("     <String>" & System.Security.SecurityElement.Escape(pAlbumName) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")                            'this tag is required otherwise mkvpropedit will not remove the current tag
            WriteLine("     <Name>ARTIST</Name>")
            WriteLine("     <String>" & System.Security.SecurityElement.Escape(pAlbumArtist) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>DATE_RECORDED</Name>")
            WriteLine("     <String>" & System.Security.SecurityElement.Escape(pYear) & "</String>")
            WriteLine("   </Simple>")
            WriteLine(" </Tag>")


            WriteLine(" <Tag>")             'this is the songs detail
            WriteLine("   <Targets>")
            WriteLine("     <TargetTypeValue>30</TargetTypeValue>")
            WriteLine("   </Targets>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>TITLE</Name>")
            WriteLine("     <String>" & System.Security.SecurityElement.Escape(pSongTitle) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>ARTIST</Name>")
            WriteLine("     <String>" & System.Security.SecurityElement.Escape(pArtistName) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>PART_NUMBER</Name>")
            WriteLine("     <String>" & System.Security.SecurityElement.Escape(pTrack) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>COMMENT</Name>")
            WriteLine("     <String>" & System.Security.SecurityElement.Escape(pComment) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>GENRE</Name>")
            WriteLine("     <String>" & System.Security.SecurityElement.Escape(pGenre) & "</String>")
            WriteLine("   </Simple>")
            WriteLine(" </Tag>")
            WriteLine("</Tags>")
            objWriter.Close()
            objWriter.Dispose()

            'clear the tags
            RunMKVPropertyEdit(pMediaFileFullName, "")

            'insert the new comment tags
            RunMKVPropertyEdit(pMediaFileFullName, mMKVAudioTagsFullName)

            If IO.File.Exists(mMKVAudioTagsFullName) Then
                IO.File.Delete(mMKVAudioTagsFullName)
            End If

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function
    Private Sub WriteLine(pLine As String)
        objWriter.Write(pLine)
        objWriter.Write(Environment.NewLine)
    End Sub
    ''' <summary>
    ''' Returns False only when the media file does not exist. If no tag file is produced it still
    ''' returns True and leaves the ByRef values as they were.
    ''' </summary>
    Public Function GetMKVAudioTags(pMediaFileFullName As String, ByRef pTrack As String, ByRef pAlbumArtist As String, ByRef pAlbumName As String, ByRef pArtistName As String, ByRef pSongTitle As String,
                                         ByRef pYear As String, ByRef pGenre As String, ByRef pComment As String) As Boolean

        Dim bolRC As Boolean

        Dim objInfo As New System.IO.FileInfo(pMediaFileFullName)
        Dim mDirectory As String = objInfo.Directory.FullName
        Dim mMediaFileExtension As String = (objInfo.Extension).ToLower
        Dim mMediaFileNameOnly As String = objInfo.Name

        Dim mMKVAudioTagsFullName As String = IO.Path.Combine(mDirectory, IO.Path.ChangeExtension(mMediaFileNameOnly, ".xml"))

        Dim plines() As String

        Try
            If System.IO.File.Exists(pMediaFileFullName) = False Then
                Return False
            End If

            If System.IO.File.Exists(mMKVAudioTagsFullName) = True Then
                System.IO.File.Delete(mMKVAudioTagsFullName)
            End If

            RunMKVExtract(pMediaFileFullName, mMKVAudioTagsFullName)

            'check if the xml file was created
            If System.IO.File.Exists(mMKVAudioTagsFullName) Then
                ' The lines are read into memory so the tag file can be deleted before parsing.
                plines = System.IO.File.ReadAllLines(mMKVAudioTagsFullName)
                If System.IO.File.Exists(mMKVAudioTagsFullName) Then
                    IO.File.Delete(mMKVAudioTagsFullName)
                End If

                pAlbumArtist = GetValueFromMKVXML(plines, "50", "ARTIST")
                pAlbumName = GetValueFromMKVXML(plines, "50", "TITLE")
                pYear = GetValueFromMKVXML(plines, "50", "DATE_RECORDED")

                pTrack = GetValueFromMKVXML(plines, "30", "PART_NUMBER")
                pArtistName = GetValueFromMKVXML(plines, "30", "ARTIST")
                pSongTitle = GetValueFromMKVXML(plines, "30", "TITLE")
                pGenre = GetValueFromMKVXML(plines, "30", "GENRE")
                pComment = GetValueFromMKVXML(plines, "30", "COMMENT")

            End If
            bolRC = True
        Catch ex As Exception
            ' Removes a half-read tag file so a later call does not find it.
            If System.IO.File.Exists(mMKVAudioTagsFullName) Then
                IO.File.Delete(mMKVAudioTagsFullName)
            End If
            bolRC = False
        End Try

        Return bolRC

    End Function

    Private Function GetValueFromMKVXML(plines() As String, ByVal pTagType As String, ByVal pKey As String) As String

        Dim mFoundMKVTag As Boolean = False
        Dim mFoundMKVKey As Boolean = False
        Dim mvalue As String = ""


        Try

            For Each line In plines
                If mFoundMKVTag = False Then
                    ' The trailing "<" makes the match exact, so looking for 50 does not hit 500
                    ' and TITLE does not hit TITLE_SORT. Only the first Targets block with this
                    ' value is used.
                    If line.Contains("<TargetTypeValue>" & pTagType & "<") Then
                        mFoundMKVTag = True
                    End If
                Else 'look for the key parameter
                    ' The key search does not stop at </Tag>, so a key missing from the wanted
                    ' block can be picked up from a later block.
                    If mFoundMKVKey = False Then
                        If line.Contains("<Name>" & pKey & "<") Then
                            mFoundMKVKey = True
                        End If
                    Else
                        If mFoundMKVTag = True And mFoundMKVKey = True Then
                            ' The value is taken from the line right after the Name line, so this
                            ' relies on String following Name on its own line, as in the file
                            ' written by UpdateMKVAudioTags.
                            mvalue = line.Trim
                            mvalue = mvalue.Replace("<String>", "").Replace("</String>", "").Trim
                            Exit For
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            mvalue = ""
        End Try

        'turn the escaped XML entities back into their characters, ampersand last so it is not decoded twice
        Return mvalue.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", """").Replace("&apos;", "'").Replace("&amp;", "&")

    End Function

    Private Sub RunMKVPropertyEdit(pMKVFileName As String, pXMLFileName As String)
        'run the mkvpropedit.exe to edit the tags in an mka file
        '----------------------------------------------------------
        'This will merge the file as for eq if your file is
        'c:\movies\test.mkv
        'then
        'c:\movies\test.xml
        'must exist.

        Dim strParam As String

        Try

            ' An empty XML name passes "--tags Global:" with no file, which removes the global
            ' tags instead of setting them.
            If pXMLFileName = "" Then
                strParam = """" & pMKVFileName & """" & " --tags Global:"
            Else
                ' Both paths are quoted so spaces survive, e.g. "C:\m\a.mka" --tags
                ' Global:"C:\m\a.xml".
                strParam = """" & pMKVFileName & """" & " --tags Global:""" & pXMLFileName & """"
            End If


            Dim objRunMKVMergeWithProgress As New VelsaVo.RunMKVMergeWithProgress
            Task.Run(Function() objRunMKVMergeWithProgress.RunExeAndGetOutputAsync("mkvpropedit.exe", strParam)).GetAwaiter().GetResult()

        Catch ex As Exception
            ' Errors are reported through ErrorEvent and are not thrown to the caller.
            RaiseEvent ErrorEvent("Error in RunMKVPropertyEdit: " & ex.Message)
        End Try

        Return

    End Sub

    Private Sub RunMKVExtract(pMKVFileName As String, pXMLFileName As String)
        'run the mkvextract.exe to extract the tags of an mka file into an xml file
        '----------------------------------------------------------

        Dim strParam As String
        ' Builds "file.mka" tags "file.xml", the mkvextract form that writes the global tags to
        ' the given XML file.
        strParam = """" & pMKVFileName & """" & " tags " & """" & pXMLFileName & """"

        Try
            Dim objRunMKVMergeWithProgress As New VelsaVo.RunMKVMergeWithProgress
            Task.Run(Function() objRunMKVMergeWithProgress.RunExeAndGetOutputAsync("mkvextract.exe", strParam)).GetAwaiter().GetResult()
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in RunMKVExtract: " & ex.Message)
        End Try

        Return

    End Sub
End Class
