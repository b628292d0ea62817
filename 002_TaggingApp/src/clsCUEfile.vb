' Reads a CUE sheet into album details and a list of tracks with durations. ProcessCUEtoGetTracks
' is the entry point: it first calls GetAlbumInfo, which reads the header lines up to the first
' FILE entry, records the cue's folder and sets Duration from that media file. It then rereads the
' whole sheet and builds one clsCUETrack per INDEX 01 line. A track's duration is the gap to the
' next track's start, or, for the last track of a file, the file's length minus its start.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Public Class clsCUEfile

    Private mAlbumArtist As String = ""
    Private mAlbumName As String = ""
    Private mYear As String = ""
    Private mGenre As String = ""
    Private mComment As String = ""
    Private mFile As String = ""
    ''' <summary>
    ''' Replaced with a new list on each ProcessCUEtoGetTracks call, so a list obtained earlier from
    ''' TrackList keeps the old tracks.
    ''' </summary>
    Private mTrackList As New List(Of clsCUETrack)
    ''' <summary>
    ''' Set only when GetAlbumInfo finds a FILE entry; track file names are resolved against this
    ''' folder.
    ''' </summary>
    Private CurrentCueFolderName As String = ""

    Public Property AlbumArtist() As String
        Get
            Return mAlbumArtist
        End Get
        Set(ByVal Value As String)
            mAlbumArtist = Value
        End Set
    End Property

    Public Property AlbumName() As String
        Get
            Return mAlbumName
        End Get
        Set(ByVal Value As String)
            mAlbumName = Value
        End Set
    End Property

    Public Property Year() As String
        Get
            Return mYear
        End Get
        Set(ByVal Value As String)
            mYear = Value
        End Set
    End Property

    Public Property Genre() As String
        Get
            Return mGenre
        End Get
        Set(ByVal Value As String)
            mGenre = Value
        End Set
    End Property

    Public Property Comment() As String
        Get
            Return mComment
        End Get
        Set(ByVal Value As String)
            mComment = Value
        End Set
    End Property

    Public Property File() As String
        Get
            Return mFile
        End Get
        Set(ByVal Value As String)
            mFile = Value
        End Set
    End Property

    Public ReadOnly Property TrackList() As List(Of clsCUETrack)
        Get
            Return mTrackList
        End Get
    End Property

    ''' <summary>
    ''' Length in seconds of the first FILE's media, set by GetAlbumInfo; stays at its previous
    ''' value if there is no FILE line or reading fails.
    ''' </summary>
    Public Property Duration() As Single = 0

    Public Function ProcessCUEtoGetTracks(pFileName As String) As Boolean
        Dim tmpStartTime As String = ""
        Dim tmpMillisecs As Integer

        mTrackList = New List(Of clsCUETrack)

        ' Must run before the track loop, because GetTrackFileDurationInSeconds relies on the
        ' CurrentCueFolderName and Duration it sets.
        GetAlbumInfo(pFileName)  'get album name etc.

        'Get each track from the CUE
        Try
            Using MyFileStream As New StreamReader(pFileName, System.Text.Encoding.UTF8)
                Dim textLine As String
                Dim tmpFileName As String = "", tmpTrackname As String = "", tmpPerformer As String = ""

                ' FILE, TITLE and PERFORMER only update running values, and a track is emitted at
                ' INDEX 01 with whatever was seen last. A track with no PERFORMER of its own
                ' inherits the previous one, which for the first track is the album performer.
                Do While MyFileStream.Peek() >= 0
                    textLine = MyFileStream.ReadLine().Trim
                    If textLine.StartsWith("FILE") Then
                        tmpFileName = GetTxtBetweenQuotes(textLine)
                    ElseIf textLine.StartsWith("TITLE") Then
                        tmpTrackname = GetTxtBetweenQuotes(textLine)
                    ElseIf textLine.StartsWith("PERFORMER") Then
                        tmpPerformer = GetTxtBetweenQuotes(textLine)
                    ElseIf textLine.StartsWith("INDEX 01") Then
                        ' For example, "INDEX 01 03:25:10" leaves "03:25:10".
                        tmpStartTime = textLine.Replace("INDEX 01", "").Trim

                        mTrackList.Add(New clsCUETrack() With {.TrackName = tmpTrackname,
                           .FileName = tmpFileName, .StartTime = tmpStartTime, .Artist = tmpPerformer})
                    End If
                Loop
            End Using


            'calculate the duration of each track, as well as formatted text version which is displayed on the cue editor screen
            For i = 0 To TrackList.Count - 1
                tmpStartTime = TrackList(i).StartTime
                Try
                    ' For the last track, i + 1 is out of range and the exception sends it to the
                    ' Catch below. The last track of each file is sent there as well.
                    If TrackList(i + 1).FileName <> TrackList(i).FileName Then Throw New ArgumentOutOfRangeException("i")
                    ' For example, start times converting to 0 and 215000 ms give 215000 ms, so
                    ' Duration is 215.0 seconds.
                    tmpMillisecs = modUtils.GetMilliSecondsFromHHMMSSFF(TrackList(i + 1).StartTime) - modUtils.GetMilliSecondsFromHHMMSSFF(tmpStartTime)
                    TrackList(i).Duration = tmpMillisecs * 0.001
                Catch ex As Exception
                    'last track, so calculate 
                    tmpMillisecs = (GetTrackFileDurationInSeconds(TrackList(i).FileName) * 1000) - GetMilliSecondsFromHHMMSSFF(tmpStartTime)

                    ' For example, a 300 second file with this track starting at 215000 ms gives
                    ' 85000 ms, or 85.0 seconds. Any other exception in the Try above also lands
                    ' in this branch.
                    TrackList(i).Duration = tmpMillisecs * 0.001
                End Try

                TrackList(i).PlayTimeSecs = modUtils.ConvertSecondstoFormattedString(tmpMillisecs)
            Next

            Return True
        Catch ex As Exception
            ' Failing to open or read the sheet, or an error in the Catch branch, returns False,
            ' and any tracks added so far stay in TrackList.
            Return False
        End Try

    End Function


    Private Function GetTrackFileDurationInSeconds(pTrackFileName As String) As Single
        ' The first FILE's length was already read by GetAlbumInfo, so it is reused rather than
        ' read again.
        If pTrackFileName = mFile Then Return Duration
        Return CSng(GetMediaFileDurationInSeconds(IO.Path.Combine(CurrentCueFolderName, pTrackFileName)))
    End Function

    ''' <summary>
    ''' Gets the text within speech marks from a string var
    ''' </summary>
    ''' <param name="pInputText"></param>
    ''' <returns></returns>
    Private Function GetTxtBetweenQuotes(pInputText As String) As String
        Try
            ' The lazy match takes the first quoted pair only, so TITLE "A" "B" gives A.
            Dim rgx As New Regex("\"".*?\""")
            Dim matches = rgx.Matches(pInputText)

            If matches.Count > 0 Then
                'found result
                Return matches(0).ToString.Replace("""", "").Trim

            End If
        Catch ex As Exception

        End Try

        ' Returned when the line has no quoted text or the match fails.
        Return ""
    End Function

    Private Sub GetAlbumInfo(pFileName As String)

        ' Any exception, including one from reading the media duration, is swallowed, which leaves
        ' the fields set up to that point.
        Try
            Dim textLine As String

            Using MyFileStream As New StreamReader(pFileName, System.Text.Encoding.UTF8)
                Do While MyFileStream.Peek() >= 0
                    textLine = MyFileStream.ReadLine().Trim
                    ' Header lines come before the first FILE, so these are album values. The
                    ' empty checks keep the first value found and also any value set before the
                    ' call.
                    If textLine.StartsWith("TITLE") Then
                        If mAlbumName = "" Then
                            mAlbumName = GetTxtBetweenQuotes(textLine)
                        End If
                    ElseIf textLine.StartsWith("PERFORMER") Then
                        If mAlbumArtist = "" Then
                            mAlbumArtist = GetTxtBetweenQuotes(textLine)
                        End If
                    ElseIf textLine.StartsWith("REM GENRE") Then
                        If mGenre = "" Then
                            mGenre = GetTxtBetweenQuotes(textLine)
                        End If
                    ElseIf textLine.StartsWith("REM COMMENT") Then
                        If mComment = "" Then
                            mComment = GetTxtBetweenQuotes(textLine)
                        End If
                    ElseIf textLine.StartsWith("REM DATE") Then
                        If mYear = "" Then
                            ' REM DATE is unquoted, so the rest of the line is kept, for example
                            ' "REM DATE 1999" gives "1999".
                            mYear = textLine.Replace("REM DATE", "").Trim
                        End If
                    ElseIf textLine.StartsWith("FILE") Then
                        'could be on several lines - but we can stop once we have got one FILE entry
                        If mFile = "" Then mFile = GetTxtBetweenQuotes(textLine)
                        ' Stopping here keeps the track-level TITLE and PERFORMER lines from
                        ' reaching the album fields.
                        Exit Do
                    End If
                Loop
            End Using

            ' Without a FILE entry, CurrentCueFolderName and Duration keep their previous values.
            If mFile <> "" Then
                'get folder to obtain the total duration
                CurrentCueFolderName = (New IO.FileInfo(pFileName)).Directory.FullName
                Dim tmpFileName As String = IO.Path.Combine(CurrentCueFolderName, mFile)
                Duration = GetMediaFileDurationInSeconds(tmpFileName)

            End If
        Catch ex As Exception

        End Try

    End Sub


End Class
