Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports VelsaVo.clsMKVAlbumTags

''' <summary>
''' Builds a temporary tag XML next to the media file, applies it with mkvpropedit, and reads tags
''' back from ffprobe's text output.
''' </summary>
Public Class MatroskaTagging
    Private objWriter As StreamWriter
    Private objReader As StreamReader

    Public Event ErrorEvent(ByVal pErrorMsg As String)

    ''' <summary>
    ''' No return type is declared, so the Boolean result is returned as Object.
    ''' </summary>
    Public Function UpdateMKVAudioTags(ByVal pMediaFileFullName As String, pTags As clsAlbumTrackTags)
        '* mkvpropedit for editing\writing tags.
        '* From https://mkvtoolnix.download/doc/mkvpropedit.html and at the end of document
        '* Example xml tag file: https://www.matroska.org/technical/tagging/index.html
        '* XML tag reference: https://www.matroska.org/technical/specs/tagging/index.html

        Dim objFileInfo As New FileInfo(pMediaFileFullName)

        '* The .xml is COMPLETELY different format from the .json.
        Dim strXMLTagsFileName As String = Path.Combine(objFileInfo.Directory.FullName, Path.ChangeExtension(objFileInfo.Name, ".xml"))

        '* For now, just use an XML file

        Try
            '* 1st, Get rid of any existing tag xml file.
            '* https://www.matroska.org/technical/tagging/index.html
            '* Potential tags: Album, Artist, AlbumArtist, Year, Genre, Mood, Comment, TrackCount. Disc, DiscCount, DiscSubTitle
            ' Genre - no need to check if genre contain Audiobook, that's done outside.
            '* Also MUSICBRAINZ_ARTISTID, MUSICBRAINZ_ALBUMARTISTID, MUSICBRAINZ_ALBUMID, MUSICBRAINZ_RELEASEGROUPID, DATE_RECORDED
            '* Write to music brains album id to .mka tags, MusicBrainz Picard may see/use that.

            If File.Exists(strXMLTagsFileName) Then
                '* We're going to rewrite all the tags and make new.
                File.Delete(strXMLTagsFileName)
            End If

            ' File.AppendText creates the file afresh, as any old one was just deleted, and writes
            ' UTF-8.
            Using objWriter As StreamWriter = File.AppendText(strXMLTagsFileName)
                objWriter.WriteLine("<?xml version=""1.0""?>")
                objWriter.WriteLine("<!DOCTYPE Tags SYSTEM ""matroskatags.dtd"">")
                objWriter.WriteLine("<Tags>")
                objWriter.WriteLine(" <Tag>")

                '* Note that targettypevalue 50 is used by album and artist tags.
                '* See https://www.matroska.org/technical/tagging/index.html
                WriteMatroskaSimpleTag("TITLE", pTags.Album, objWriter)
                WriteMatroskaSimpleTag("ALBUM", pTags.Album, objWriter)
                WriteMatroskaSimpleTag("ARTIST", pTags.AlbumArtist, objWriter)
                WriteMatroskaSimpleTag("DATE_RECORDED", pTags.Year, objWriter)
                WriteMatroskaSimpleTag("GENRE", pTags.Genre, objWriter)
                WriteMatroskaSimpleTag("DISCSUBTITLE", pTags.DiscSubTitle, objWriter)
                WriteMatroskaSimpleTag("TOTAL_PARTS", pTags.TrackCount, objWriter)
                '* Add all the MusicBrains Ids.
                WriteMatroskaSimpleTag("MUSICBRAINZ_ALBUMARTIST", pTags.AlbumArtist, objWriter)
                WriteMatroskaSimpleTag("MUSICBRAINZ_ALBUMARTISTID", pTags.MUSICBRAINZ_ALBUMARTISTID, objWriter)
                WriteMatroskaSimpleTag("MUSICBRAINZ_ARTISTID", pTags.MUSICBRAINZ_ALBUMARTISTID, objWriter)
                WriteMatroskaSimpleTag("MUSICBRAINZ_ALBUMID", pTags.MUSICBRAINZ_ALBUMID, objWriter)
                WriteMatroskaSimpleTag("MUSICBRAINZ_RELEASEGROUPID", pTags.MUSICBRAINZ_RELEASEGROUPID, objWriter)

                objWriter.WriteLine(" </Tag>")
                objWriter.WriteLine(" <Tag>")

                '* Only save TITLE and If chapters, number of chapters in TOTAL_PARTS - it's probably already there but may be wrong.
                '* Actual chapters are just one track TITLE.
                WriteMatroskaSimpleTag("TITLE", pTags.Title, objWriter)

                objWriter.WriteLine(" </Tag>")
                objWriter.WriteLine("</Tags>")
            End Using

            '* Save it.
            SaveMKVTags(pMediaFileFullName, strXMLTagsFileName)

            If File.Exists(strXMLTagsFileName) Then
                File.Delete(strXMLTagsFileName)
            End If

            ' True even if mkvpropedit failed, as SaveMKVTags raises ErrorEvent instead of
            ' throwing.
            Return True

        Catch ex As Exception

            ' The temporary XML file is left in place on this path.
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Writes album-level tags and one track-level Tag per chapter, then replaces all of the file's
    ''' tags with them.
    ''' </summary>
    Public Function UpdateMatrokaAudioTags(ByVal pMediaFile As FileInfo, pTags As clsMKVAlbumTags) As Boolean
        '* mkvpropedit for editing\writing tags.
        '* From https://mkvtoolnix.download/doc/mkvpropedit.html
        '* Example xml tag file: https://www.matroska.org/technical/tagging/index.html
        '* Official XML tag reference: https://www.matroska.org/technical/specs/tagging/index.html
        '* Another lot of official info: https://matroska.org/technical/tagging/index.html


        '* The .xml is COMPLETELY different format from the .json.
        Dim strXMLTagsFileName As String = Path.Combine(pMediaFile.Directory.FullName, Path.ChangeExtension(pMediaFile.Name, ".xml"))

        '* These things specify if we create chapter tags for every chapter or just one overall chapter tag.
        Dim intChapterCount As Integer = GetInt(pTags.Chapters.Count)
        ' TOTAL_PARTS arrives as text; GetInt turns it into the number reused as every chapter's
        ' TOTAL_PARTS below.
        Dim chtOneChapterOnlyTags As Integer = GetInt(pTags.TOTAL_PARTS)

        Try
            '* 1st, Get rid of any existing tag xml file.
            '* Tags for mkvedit, must be XML.
            '* Tag XML reference: https://matroska.org/technical/elements.html
            '* Tag\album\artist\track tag standard elements documented here https://matroska.org/technical/tagging/index.html
            '* Potential tags: Album, Artist, AlbumArtist, Year, Genre, Mood, Comment, TrackCount. Disc, DiscCount, DiscSubTitle
            '* Also MUSICBRAINZ_ARTISTID, MUSICBRAINZ_ALBUMARTISTID, MUSICBRAINZ_ALBUMID, MUSICBRAINZ_RELEASEGROUPID, DATE_RECORDED
            '* Write to music brains album id to .mka tags, MusicBrainz Picard may see/use that.

            If File.Exists(strXMLTagsFileName) Then
                '* We're going to rewrite all the tags and make new.
                File.Delete(strXMLTagsFileName)
            End If

            ' File.AppendText creates the file afresh, as any old one was just deleted. It writes
            ' UTF-8, which the declaration leaves as the XML default.
            Using objWriter As StreamWriter = File.AppendText(strXMLTagsFileName)
                With objWriter
                    '* Note that targettypevalue 50 is used by album and artist tags.
                    '* See https://www.matroska.org/technical/tagging/index.html
                    .WriteLine("<?xml version=""1.0""?>")
                    .WriteLine("<!-- <!DOCTYPE Tags SYSTEM ""matroskatags.dtd""> -->")
                    .WriteLine("<Tags>")
                    .WriteLine(" <Tag>")

                    ' Level 50 applies the following tags to the whole file as the album.
                    WriteMatroskaTargetTag("50", objWriter)
                    WriteMatroskaSimpleTag("TITLE", pTags.Title, objWriter)
                    WriteMatroskaSimpleTag("ALBUM", pTags.Title, objWriter)
                    WriteMatroskaSimpleTag("ARTIST", pTags.Artist, objWriter)
                    WriteMatroskaSimpleTag("ALBUMARTIST", pTags.Artist, objWriter)
                    WriteMatroskaSimpleTag("DATE_RECORDED", pTags.DATE_RECORDED, objWriter)
                    WriteMatroskaSimpleTag("GENRE", pTags.Genre, objWriter)
                    WriteMatroskaSimpleTag("DISCSUBTITLE", pTags.DiscSubTitle, objWriter)
                    If intChapterCount > 1 Then
                        ' Example: 3 chapters writes "3". With 0 or 1 chapters, the TOTAL_PARTS
                        ' value already held in pTags is kept.
                        WriteMatroskaSimpleTag("TOTAL_PARTS", GetInt(pTags.Chapters.Count).ToString, objWriter)
                    Else
                        WriteMatroskaSimpleTag("TOTAL_PARTS", chtOneChapterOnlyTags, objWriter)
                    End If
                    '* Add all the MusicBrains Ids.
                    WriteMatroskaSimpleTag("MUSICBRAINZ_ALBUMARTIST", pTags.Artist, objWriter)
                    WriteMatroskaSimpleTag("MUSICBRAINZ_ALBUMARTISTID", pTags.MUSICBRAINZ_ALBUMARTISTID, objWriter)
                    WriteMatroskaSimpleTag("MUSICBRAINZ_ARTISTID", pTags.MUSICBRAINZ_ARTISTID, objWriter)
                    WriteMatroskaSimpleTag("MUSICBRAINZ_ALBUMID", pTags.MUSICBRAINZ_ALBUMID, objWriter)
                    WriteMatroskaSimpleTag("MUSICBRAINZ_RELEASEGROUPID", pTags.MUSICBRAINZ_RELEASEGROUPID, objWriter)

                    .WriteLine(" </Tag>")

                    '* If 1 chapter only, make that the overall title for the whole file.
                    '* No longer put in the original tags, MKVpropedit handles that.
                    If intChapterCount = 1 Then
                        Dim chtTags = pTags.Chapters(0)
                        ' The stored ChapterNo is used here, so TRACK reads "ChapterNo/1", for
                        ' example "1/1".
                        Dim intChapterNo As Integer = GetInt(chtTags.ChapterNo)

                        .WriteLine(" <Tag>")
                        ' Level 30 marks a track or chapter, below the album level 50 of the first
                        ' Tag.
                        WriteMatroskaTargetTag("30", objWriter)
                        WriteMatroskaSimpleTag("TITLE", chtTags.Title, objWriter)

                        '* I'm adding the track number here, because not sure if mkvpropedit will add it. To check,
                        WriteMatroskaSimpleTag("TRACK", intChapterNo & "/" & intChapterCount, objWriter)
                        WriteMatroskaSimpleTag("PART_NUMBER", intChapterNo.ToString, objWriter)
                        WriteMatroskaSimpleTag("TOTAL_PARTS", chtOneChapterOnlyTags, objWriter)
                        WriteMatroskaSimpleTag("ARTIST", chtTags.Artist, objWriter)
                        ' An empty MusicBrainz id is left out rather than written as an empty
                        ' string.
                        If chtTags.MUSICBRAINZ_ARTISTID <> "" Then
                            WriteMatroskaSimpleTag("MUSICBRAINZ_ARTISTID", chtTags.MUSICBRAINZ_ARTISTID, objWriter)
                        End If
                        If chtTags.MUSICBRAINZ_TRACKID <> "" Then
                            WriteMatroskaSimpleTag("MUSICBRAINZ_TRACKID", chtTags.MUSICBRAINZ_TRACKID, objWriter)
                        End If

                        .WriteLine(" </Tag>")

                    End If

                    '* Write the chapter tags
                    Dim i As Integer = 1
                    If intChapterCount > 1 Then

                        For Each cht In pTags.Chapters
                            .WriteLine(" <Tag>")
                            ' The loop counter i numbers each tag, not the stored ChapterNo. The
                            ' second of 3 chapters gets TRACK "2/3" and PART_NUMBER "2".
                            WriteMatroskaTargetTag("30", objWriter)
                            WriteMatroskaSimpleTag("TITLE", cht.Title, objWriter)

                            '* I'm adding the track number here, because not sure if mkvpropedit will add it. To check,
                            WriteMatroskaSimpleTag("TRACK", i & "/" & intChapterCount, objWriter)
                            WriteMatroskaSimpleTag("PART_NUMBER", i.ToString, objWriter)
                            WriteMatroskaSimpleTag("TOTAL_PARTS", chtOneChapterOnlyTags, objWriter)

                            WriteMatroskaSimpleTag("ARTIST", cht.Artist, objWriter)
                            If cht.MUSICBRAINZ_ARTISTID <> "" Then
                                WriteMatroskaSimpleTag("MUSICBRAINZ_ARTISTID", cht.MUSICBRAINZ_ARTISTID, objWriter)
                            End If
                            If cht.MUSICBRAINZ_TRACKID <> "" Then
                                WriteMatroskaSimpleTag("MUSICBRAINZ_TRACKID", cht.MUSICBRAINZ_TRACKID, objWriter)
                            End If

                            .WriteLine(" </Tag>")
                            i += 1
                        Next

                    End If

                    ' With fewer than two chapters, this Tag is closed with no Targets or Simple
                    ' inside.
                    .WriteLine(" <Tag>")
                    '* Only save TITLE and If chapters, number of chapters in TOTAL_PARTS - it's probably already there but may be wrong.
                    '* Actual chapters are just one track TITLE.
                    If intChapterCount > 1 Then WriteMatroskaSimpleTag("TITLE", pTags.Title, objWriter)
                    .WriteLine(" </Tag>")

                    .WriteLine("</Tags>")

                End With

            End Using

            '* Save it.
            '* mkvpropedit options. Can be increadibly chalanging to get these right.
            '* The 1st option (which appears to do nothing, winds up removing all tags, ie deleting old/wrong tags) i
            '* needed to fix a problem that tags were not always remooved if an mkv has mire chapters.
            '* https://mkvtoolnix.download/doc/mkvpropedit.html
            SaveMKVTags(pMediaFile.FullName, strXMLTagsFileName)

            ' SaveMKVTags reports mkvpropedit failures through ErrorEvent and never throws. True
            ' here means the XML was written and the tool was run, not that the tags were applied.
            If File.Exists(strXMLTagsFileName) Then File.Delete(strXMLTagsFileName)
            Return True

        Catch ex As Exception

            ' The temporary XML file is not deleted on this path.
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Removes all tags from the file. Failures come back through ErrorEvent, never as an
    ''' exception.
    ''' </summary>
    Public Sub ClearKVTags(ByVal pMKVFileName As String, pXMLFileName As String)
        '* Clear any existing track level tags.
        '* mkvpropedit "d:\temp\IT__.mkv" --tags all:
        Try
            RunMKVpropedit(pMKVFileName, "--tags", "all:")
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in ClearKVTags: " & ex.Message)
        End Try

    End Sub

    Private Sub WriteMatroskaSimpleTag(pTagName As String, pValue As String, ByRef objWriter As StreamWriter)
        With objWriter
            .WriteLine("   <Simple>")
            .WriteLine("     <Name>" & pTagName & "</Name>")
            ' Only values are escaped; tag names are fixed strings inside this class.
            .WriteLine("     <String>" & GetEscapedXMLstring(pValue) & "</String>")
            .WriteLine("   </Simple>")
        End With
    End Sub

    Private Sub WriteMatroskaTargetTag(pTargetTypeValue As String, ByRef objWriter As StreamWriter)
        With objWriter
            .WriteLine("   <Targets>")
            .WriteLine("     <TargetTypeValue>" & pTargetTypeValue & "</TargetTypeValue>")
            .WriteLine("   </Targets>")
        End With
    End Sub

    Private Sub SaveMKVTags(ByVal pMKVFileName As String, pXMLFileName As String)
        'https://mkvtoolnix.download/doc/mkvpropedit.html
        'https://www.matroska.org/technical/tagging/index.html
        'https://www.matroska.org/technical/specs/tagging/index.html


        '* Clear any existing track level tags.
        Try
            ' With nothing after "all:", every existing tag is removed. The second call then adds
            ' only what the XML holds, so the two calls must run in this order.
            RunMKVpropedit(pMKVFileName, "--tags", "all:")
            '* Add the tags from the XML file.
            RunMKVpropedit(pMKVFileName, "--tags", "all:" & pXMLFileName)

        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in RunMKVPropertyEdit: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns 0 when neither the general stream nor the first audio stream reports a duration, or
    ''' on any error.
    ''' </summary>
    Private Function GetMatroskaFileDuration(ByVal pMKVFileName As String) As Double
        Dim Duration As Double = 0

        'https://github.com/MediaArea/MediaInfo

        Try
            Using MI As New MediaInfo(pMKVFileName)
                Duration = GetDecimal(MI.Get_(StreamKind.General, 0, "Duration", InfoKind.Text, InfoKind.Name))

                ' Some files report no general duration, so fall back to the first audio stream.
                If Duration = 0 Then
                    '* Try the audio stream durationo.
                    Duration = GetDecimal(MI.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name))
                End If
            End Using

        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in GetMatroskaFileDuration: " & ex.Message)
        End Try

        Return Duration

    End Function

    ''' <summary>
    ''' Reads file-level tags from ffprobe's text into a new clsMKVAlbumTags, adding chapter tags
    ''' only when asked.
    ''' </summary>
    Public Function GetMatroskaAudioTags(ByVal pMediaFile As FileInfo, Optional pIncludeChapterTags As Boolean = False, Optional pCreateOneChapterIfNone As Boolean = False) As clsMKVAlbumTags
        Dim lstNeededTags() As String = {"Title", "Artist", "AlbumArtist", "Year", "Genre", "Mood", "Comment", "TOTAL_PARTS",
                                         "MUSICBRAINZ_ARTISTID", "MUSICBRAINZ_ALBUMARTISTID", "MUSICBRAINZ_ALBUMID", "MUSICBRAINZ_RELEASEGROUPID",
                                         "DATE_RECORDED", "DiscSubTitle", "Remixed", "Disc", "DiscCount"}

        Dim objMKVTags As New clsMKVAlbumTags
        Dim ffprobeInfo As String
        Dim ffprobeLine As String
        Dim tagValue As String

        ffprobeInfo = RunFFprobeAndGetTagInfo(pMediaFile.FullName)

        If ffprobeInfo <> "" Then
            '* Split the into lines and start reading until the chapter info is reached,
            '*  that has everything we need.
            Using objReader As New StringReader(ffprobeInfo)
                ' Reading stops at "Chapters:" so chapter-level Title and Artist lines never
                ' overwrite the file-level values.
                Do While objReader.Peek() <> -1
                    ffprobeLine = objReader.ReadLine().Trim

                    '* If chapters, end.
                    If ffprobeLine.StartsWith("Chapters:") Then Exit Do

                    '* Get the values of the tags we need.
                    For Each tagName In lstNeededTags
                        ' Names match by case-insensitive prefix, and the loop goes on after a
                        ' hit. One line can therefore set more than one property; a DiscSubTitle
                        ' line also matches Disc.
                        If ffprobeLine.StartsWith(tagName, StringComparison.OrdinalIgnoreCase) Then
                            ' All the text after the first colon is kept: "Title :
                            ' Part 1: Intro" gives "Part 1: Intro".
                            Dim spos As String() = ffprobeLine.Split({":"c}, 2)

                            If (spos.Length > 1) Then
                                tagValue = spos(1).Trim()

                                Try
                                    ' Each name in the list must be spelled exactly as the
                                    ' property, because reflection lookup is case-sensitive. A
                                    ' missing or non-string property is skipped without notice.
                                    SetPropertyValue(GetType(clsMKVAlbumTags), tagName, objMKVTags, tagValue)

                                Catch ex As Exception
                                End Try

                            End If
                        End If
                    Next
                Loop

            End Using

            ' Year always mirrors DATE_RECORDED, replacing any value read from a Year line.
            objMKVTags.Year = objMKVTags.DATE_RECORDED

            '* Only get chapters if wanted..
            If pIncludeChapterTags Then
                GetChapterTags(ffprobeInfo, objMKVTags)
            End If

            '* To standardise rendering, ensure that if a file has no chapters, one is created.
            If pCreateOneChapterIfNone = True And objMKVTags.Chapters.Count = 0 Then
                ' The placeholder carries only its number; every text field keeps its default.
                Dim tmpCHTags As New clsMKVChapterTags With {.ChapterNo = 1}
                objMKVTags.Chapters.Add(tmpCHTags)
            End If

        End If

        ' If ffprobe gave no output, this is a fresh object with no chapters, even when
        ' pCreateOneChapterIfNone is set.
        Return objMKVTags


    End Function

    ''' <summary>
    ''' Appends one clsMKVChapterTags per "Chapter #" header, filled from the lines that follow it.
    ''' </summary>
    Private Sub GetChapterTags(ByVal pffprobeInfo As String, ByRef AlbumTags As clsMKVAlbumTags)
        Dim lstNeededTags() As String = {"Title", "Artist", "Comment", "MUSICBRAINZ_ARTISTID", "MUSICBRAINZ_TRACKID"}

        '* Goes through each line of ffprobe info and gets the Chapter and chapter tags info and returns them.
        Dim ffprobeLine As String
        Dim chapterTagValue As String
        Dim chapterTag As clsMKVChapterTags = Nothing
        Dim lstffprobeLines() As String = pffprobeInfo.Split(vbLf)
        Dim bolStartChapters As Boolean = False
        Dim intChapterNo As Integer = 0
        Dim bolOneOrMoreChaptersExits As Boolean = False

        For i = 1 To lstffprobeLines.Length()
            ffprobeLine = lstffprobeLines(i).Trim

            ' A "Stream #" line ends the chapter section. The last pending chapter is only added
            ' here, since each header adds only the chapter before it.
            If ffprobeLine.StartsWith("Stream #") Then
                If chapterTag Is Nothing Then Exit For
                AlbumTags.Chapters.Add(chapterTag)
                Exit Sub
            End If
            If ffprobeLine.StartsWith("Chapters:") Then bolStartChapters = True

            '* Gets the chapter info.
            If bolStartChapters Then
                ' Each header stores the previous chapter before starting the next one. Chapters
                ' are numbered 1, 2, 3 in order of appearance, not from the header text.
                If ffprobeLine.StartsWith("Chapter #") Then
                    If bolOneOrMoreChaptersExits Then
                        '* Must add each and every chapter up to the last.
                        AlbumTags.Chapters.Add(chapterTag)
                    End If
                    bolOneOrMoreChaptersExits = True

                    '* Get the chapter metadata.
                    intChapterNo += 1
                    chapterTag = New clsMKVChapterTags With {.ChapterNo = intChapterNo}
                    ' Move past the header so the following line is tested for tags in this same
                    ' pass.
                    i += 1
                    ffprobeLine = lstffprobeLines(i).Trim
                End If

                ' Lines before the first chapter header are ignored, even inside the chapter
                ' section.
                If bolOneOrMoreChaptersExits Then
                    '* Get the values of the tags we need.
                    For Each chapterMetaField In lstNeededTags
                        '* Values in [ ] represent the name of the field, displayed in ffprobe info.
                        '* EG [MUSICBRAINZ_ARTISTID].
                        '* Store the tag value for the appropriate meta-field, when met.
                        If ffprobeLine.StartsWith(chapterMetaField, StringComparison.OrdinalIgnoreCase) Then
                            '* Split the line on the first :
                            Dim spos As String() = ffprobeLine.Split({":"c}, 2)

                            If (spos.Length > 1) Then
                                chapterTagValue = spos(1).Trim()

                                Dim tagName As String = chapterMetaField

                                Try
                                    SetPropertyValue(GetType(clsMKVChapterTags), tagName, chapterTag, chapterTagValue)

                                Catch ex As Exception
                                End Try

                            End If
                        End If
                    Next
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Any failure is swallowed, including a property name that does not exist, so unknown tags are
    ''' simply dropped.
    ''' </summary>
    Private Shared Sub SetPropertyValue(type As Type, propertyName As String, instanceObject As Object, value As Object)
        Try
            type.GetProperty(propertyName).SetValue(instanceObject, value)

        Catch ex As Exception
        End Try
    End Sub

    Private Function RunFFprobeAndGetTagInfo(ByVal pMatroskaFileName As String) As String
        Try
            '* Build the ffmpeg command line.
            Dim pi As New ProcessStartInfo With {
                .FileName = $"""{Path.Combine(AppContext.BaseDirectory, "ffprobe.exe")}""",
                .CreateNoWindow = True,
                .UseShellExecute = False,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True,
                .StandardErrorEncoding = System.Text.Encoding.UTF8,
                .StandardOutputEncoding = System.Text.Encoding.UTF8
            }
            ' Keeps the version banner out of the text parsed for tags.
            pi.ArgumentList.Add("-hide_banner")
            ' The sectioned chapter output this adds goes to stdout and is discarded. Parsing
            ' relies on the "Chapters:" and "Chapter #" lines of the stderr dump.
            pi.ArgumentList.Add("-show_chapters")
            pi.ArgumentList.Add("-i")
            pi.ArgumentList.Add(pMatroskaFileName)

            '* Run it.
            Using proc As New Process
                proc.StartInfo = pi.ForMono()
                proc.Start()
                proc.BeginOutputReadLine()
                ' ffprobe prints its readable dump of tags and chapters to stderr, so that is the
                ' text returned. Stdout is drained asynchronously so neither pipe fills and stalls
                ' the child while stderr is read to the end.
                Dim errorResult As String = proc.StandardError.ReadToEnd()
                proc.WaitForExit()

                Return errorResult
            End Using

        Catch ex As Exception

            RaiseEvent ErrorEvent("Error running external program: mkvpropedit.exe " & ex.Message)

        End Try

        ' An empty string on any failure; GetMatroskaAudioTags then returns an empty tag set.
        Return ""

    End Function

    Private Sub RunMKVpropedit(ByVal ParamArray pArguments As String())
        'mkvpropedit.exe file.mkv --edit track:a1 --set name=Audio

        Try
            ' mkvpropedit and ffprobe are both expected in the application's own folder.
            Dim pi As New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "mkvpropedit.exe")) With {
                    .CreateNoWindow = True,
                    .UseShellExecute = False,
                    .RedirectStandardError = True,
                    .RedirectStandardOutput = True
                }
            ' Each argument is added separately through ArgumentList, so paths with spaces need no
            ' quoting.
            For Each strArgument In pArguments
                pi.ArgumentList.Add(strArgument)
            Next

            '* Run it.
            Using proc As New Process()
                proc.EnableRaisingEvents = True

                ' Assign start information to the process.
                proc.StartInfo = pi.ForMono()

                ' Start the process.
                proc.Start()

                ' Start asynchronous read of standard output stream.
                proc.BeginOutputReadLine()

                proc.WaitForExit()
            End Using

        Catch ex As Exception

            RaiseEvent ErrorEvent("Error running external program: mkvpropedit.exe " & ex.Message)

        End Try
    End Sub

End Class
