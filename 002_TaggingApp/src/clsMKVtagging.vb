' Writes and reads Matroska tags on a media file by passing them through a temporary XML file
' placed beside it, named after the media file with an .xml extension. Writing builds that XML
' with an album-level and a track-level Tag, runs mkvpropedit twice through the background worker
' (once to reset, once to apply) and deletes the XML. Reading runs mkvextract into the same path,
' loads the lines, deletes the file and pulls each value out with a line-by-line scan. Both
' directions share the XML path, and WriteLine needs objWriter to be open first.
Imports System.IO
Imports System.Xml
Imports DevExpress.XtraEditors
Imports VelsaVo

Public Class clsMKVtagging

    Private objWriter As StreamWriter
    Private objReader As StreamReader
    Private WithEvents _BGWorker As New clsBGWorker

    Public Function UpdateMKVAudioTags(pMediaFileFullName As String, pTags As clsAlbumTrackTags, Optional pTagAlbumArt As Boolean = False)

        Dim mKVFile As New FileInfo(pMediaFileFullName)
        Dim pFolder As String = mKVFile.Directory.FullName
        Dim pExtension As String = mKVFile.Extension.ToLower
        ' Example: for C:\Music\song.mka the XML path is C:\Music\song.xml; any existing file with
        ' that name is overwritten by this process.
        Dim pXMLFileName As String = Path.Combine(pFolder, Path.GetFileNameWithoutExtension(mKVFile.Name) & ".xml")

        Try

            ' File.AppendText would add to an existing file, so it is deleted first to start from
            ' an empty document.
            If File.Exists(pXMLFileName) Then
                File.Delete(pXMLFileName)
            End If

            ' objWriter is the field that WriteLine uses, so every WriteLine call below goes into
            ' this file.
            objWriter = File.AppendText(pXMLFileName)

            WriteLine("<?xml version=""1.0""?>")
            WriteLine("<!-- <!DOCTYPE Tags SYSTEM ""matroskatags.dtd""> -->")
            WriteLine("<Tags>")
            WriteLine(" <Tag>")
            WriteLine("   <Targets>")
            ' In Matroska tagging, target type 50 is the album level and 30, used in the second
            ' Tag, is the track level.
            WriteLine("     <TargetTypeValue>50</TargetTypeValue>")
            WriteLine("   </Targets>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>TITLE</Name>")
            ' The album-level TITLE and ALBUM both receive the album name.
            WriteLine("     <String>" & EscapeXmlText(pTags.Album) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>ALBUM</Name>")
            WriteLine("     <String>" & EscapeXmlText(pTags.Album) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>ARTIST</Name>")
            WriteLine("     <String>" & EscapeXmlText(pTags.AlbumArtist) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>DATE_RECORDED</Name>")
            ' Year, TrackCount and the MusicBrainz ids are written as they are, without the
            ' escaping applied to the text fields.
            WriteLine("     <String>" & pTags.Year & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>TOTAL_PARTS</Name>")
            WriteLine("     <String>" & pTags.TrackCount & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>MUSICBRAINZ_ALBUMARTISTID</Name>")
            WriteLine("     <String>" & pTags.MUSICBRAINZ_ALBUMARTISTID & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>MUSICBRAINZ_ALBUMID</Name>")
            WriteLine("     <String>" & pTags.MUSICBRAINZ_ALBUMID & "</String>")
            WriteLine("   </Simple>")
            WriteLine(" </Tag>")
            WriteLine(" <Tag>")
            WriteLine("   <Targets>")
            WriteLine("     <TargetTypeValue>30</TargetTypeValue>")
            WriteLine("   </Targets>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>TITLE</Name>")
            WriteLine("     <String>" & EscapeXmlText(pTags.Title) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>ARTIST</Name>")
            WriteLine("     <String>" & EscapeXmlText(pTags.Artist) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>PART_NUMBER</Name>")
            ' The part number is written as track/count; for track 3 of 12 it is 3/12, and
            ' GetMKVAudioTags returns that whole string as the track.
            WriteLine("     <String>" & pTags.Track & "/" & pTags.TrackCount & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>COMMENT</Name>")
            WriteLine("     <String>" & EscapeXmlText(pTags.Comment) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>GENRE</Name>")
            WriteLine("     <String>" & EscapeXmlText(pTags.Genre) & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>MUSICBRAINZ_ARTISTID</Name>")
            WriteLine("     <String>" & pTags.MUSICBRAINZ_ARTISTID & "</String>")
            WriteLine("   </Simple>")
            WriteLine("   <Simple>")
            WriteLine("     <Name>MUSICBRAINZ_ALBUMID</Name>")
            WriteLine("     <String>" & pTags.MUSICBRAINZ_ALBUMID & "</String>")
            WriteLine("   </Simple>")
            WriteLine(" </Tag>")
            WriteLine("</Tags>")
            ' The writer is closed so that all lines are flushed to disk before mkvpropedit reads
            ' the file.
            objWriter.Close()
            objWriter.Dispose()

            Application.DoEvents()

            'Rest Tags to NULL first as mkvpropedit sometimes does not write ALL TAGS
            'There seems to be a bug in mkvpropedit 

            RunMKVPropertyEdit(pMediaFileFullName, "")
            Application.DoEvents()
            ' The second run applies the XML that was just written, after the reset call above has
            ' cleared the global tags.
            RunMKVPropertyEdit(pMediaFileFullName, pXMLFileName)
            Application.DoEvents()
            If File.Exists(pXMLFileName) Then
                File.Delete(pXMLFileName)
            End If
            _BGWorker = Nothing
            ' Any exception in the steps above returns False; errors raised inside
            ' RunMKVPropertyEdit are reported there and do not reach this handler.
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Private Sub WriteLine(pLine As String)
        objWriter.WriteLine(pLine)
    End Sub
    ''' <summary>
    ''' Ampersand is replaced first, so the entities produced for &lt; and &gt; are not escaped a
    ''' second time: "Rock &amp; Roll &lt;Live&gt;" becomes "Rock &amp;amp; Roll
    ''' &amp;lt;Live&amp;gt;". Nothing yields an empty string.
    ''' </summary>
    Private Function EscapeXmlText(pValue As String) As String
        If pValue Is Nothing Then Return ""
        Return pValue.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    Private Sub RunMKVPropertyEdit(pMKVFileName As String, pXMLFileName As String)

        Dim pArgs As String
        ' An empty XML path gives an argument ending in "--tags Global:" with no file name, which
        ' is the form used for the reset call. Otherwise it gives, for example, "C:\a.mka" --tags
        ' Global:"C:\a.xml".
        If pXMLFileName = "" Then
            pArgs = """" & pMKVFileName & """ --tags Global:"
        Else
            pArgs = """" & pMKVFileName & """ --tags Global:""" & pXMLFileName & """"
        End If

        Try
            _BGWorker.RunExeInBackGround("mkvpropedit.exe", pArgs)
        Catch ex As Exception
            ' The error is shown to the user and swallowed, so the calling method goes on with its
            ' next step.
            XtraMessageBox.Show("Error in RunMKVPropertyEdit: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Results come back through the ByRef parameters. If the extract produces no XML file, they
    ''' keep the caller's values and True is still returned.
    ''' </summary>
    Public Function GetMKVAudioTags(pMediaFileFullName As String, ByRef pTrack As String, ByRef pAlbumArtist As String, ByRef pAlbumName As String,
                                    ByRef pArtistName As String, ByRef pSongTitle As String, ByRef pYear As String, ByRef pGenre As String, ByRef pComment As String) As Boolean


        Dim mKVFile As New FileInfo(pMediaFileFullName)
        Dim pFolder As String = mKVFile.Directory.FullName
        Dim pExtension As String = mKVFile.Extension.ToLower
        Dim pXMLFileName As String = Path.Combine(pFolder, Path.GetFileNameWithoutExtension(mKVFile.Name) & ".xml")

        Try

            ' A missing media file returns False at once, and the outputs stay untouched.
            If File.Exists(pMediaFileFullName) Then
                If File.Exists(pXMLFileName) Then
                    File.Delete(pXMLFileName)
                End If

                RunMKVExtract(pMediaFileFullName, pXMLFileName)
                Application.DoEvents()

                If File.Exists(pXMLFileName) Then
                    ' The lines are read into memory before the file is deleted, so all the
                    ' lookups below work from the array.
                    Dim pLines() As String = File.ReadAllLines(pXMLFileName)
                    If File.Exists(pXMLFileName) Then
                        File.Delete(pXMLFileName)
                    End If

                    ' Album-level values come from the Tag with target 50 and track-level values
                    ' from target 30, matching the layout written by UpdateMKVAudioTags.
                    pAlbumArtist = GetValueFromMKVXML(pLines, "50", "ARTIST")
                    pAlbumName = GetValueFromMKVXML(pLines, "50", "ALBUM")
                    pYear = GetValueFromMKVXML(pLines, "50", "DATE_RECORDED")

                    pTrack = GetValueFromMKVXML(pLines, "30", "PART_NUMBER")
                    pArtistName = GetValueFromMKVXML(pLines, "30", "ARTIST")
                    pSongTitle = GetValueFromMKVXML(pLines, "30", "TITLE")
                    pGenre = GetValueFromMKVXML(pLines, "30", "GENRE")
                    pComment = GetValueFromMKVXML(pLines, "30", "COMMENT")

                    File.Delete(pXMLFileName)
                End If
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            ' The temporary XML is removed on failure as well, so no stray file stays beside the
            ' media file.
            If File.Exists(pXMLFileName) Then
                File.Delete(pXMLFileName)
            End If
            Return False
        End Try

    End Function

    Private Sub RunMKVExtract(pMKVFileName As String, pXMLFileName As String)


        ' Builds an argument such as "C:\a.mka" tags "C:\a.xml", which asks mkvextract to write
        ' the file's tags as XML to that path.
        Dim pArgs As String = """" & pMKVFileName & """ tags """ & pXMLFileName & """"

        Try
            _BGWorker.RunExeInBackGround("mkvextract.exe", pArgs)
        Catch ex As Exception
            XtraMessageBox.Show("Error in RunMKVExtract: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Scans in three stages: first the line that opens the wanted Tag section, then the first
    ''' later line with the key's Name, then the line after that, read as the value. It expects each
    ''' element on its own line, as the written and extracted files are laid out. It returns an
    ''' empty string if no value is reached.
    ''' </summary>
    Private Function GetValueFromMKVXML(plines() As String, pTagType As String, pKey As String) As String

        Dim pValue As String = ""
        Dim pSectionFound As Boolean = False
        Dim pKeyfound As Boolean = False

        Try

            For Each line In plines
                If Not pSectionFound Then  'Find the tags section first
                    If pTagType = "50" Then
                        ' For target 50, a Targets element that is empty or names ALBUM also
                        ' counts as the album section, besides an explicit value of 50.
                        If (line.Contains("<Targets />") Or line.Contains("<Targets/>") Or line.Contains("<TargetTypeValue>" & pTagType & "<") _
                                                                       Or line.Contains("<TargetType>ALBUM<")) Then
                            pSectionFound = True
                        End If

                    Else
                        If line.Contains("<TargetTypeValue>" & pTagType & "<") Then
                            pSectionFound = True
                        End If

                    End If


                ElseIf Not pKeyfound Then  'Find keyname in tags section:  TITLE, etc
                    If line.Contains("<Name>" & pKey & "<") Then
                        pKeyfound = True
                    End If

                ElseIf pSectionFound And pKeyfound Then 'Now search value in key 
                    ' The value is taken from the line after the Name with its String tags
                    ' removed; for <String>Jazz</String> this gives Jazz.
                    pValue = line.Trim.Replace("<String>", "").Replace("</String>", "").Trim
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Any exception during the scan yields an empty value.
            pValue = ""
        End Try

        ' The escaped XML entities are turned back into their characters, ampersand last so it is not decoded twice.
        Return pValue.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", """").Replace("&apos;", "'").Replace("&amp;", "&")
    End Function


End Class
