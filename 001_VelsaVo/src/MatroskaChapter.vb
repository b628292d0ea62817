''' <summary>
''' One chapter of a Matroska file. Start and End are in nanoseconds as ffprobe reports them,
''' StartTimeDec and EndTimeDec in seconds; the chapter XML is written from the seconds.
''' </summary>
Public Class MatroskaChapter
    Private Shared ReadOnly _Random As New Random

    ''' <summary>
    ''' Every chapter gets its own random UID, which the chapter and tag XML files both target.
    ''' pWholeFile marks the one chapter made up for a file that has no chapters.
    ''' </summary>
    Public Sub New(pWholeFile As Boolean)
        WholeFile = pWholeFile
        SyncLock _Random
            ChapterUID = _Random.Next(10000000, 1000000000).ToString
        End SyncLock
    End Sub

    Public ReadOnly Property WholeFile As Boolean
    Public Property ChapterUID As String
    Public Property time_base As String = ""
    Public Property Start As Long
    Public Property [End] As Long
    Public Property StartTimeDec As Decimal
    Public Property EndTimeDec As Decimal
    ''' <summary>Keys are case-insensitive, so "Title" and "TITLE" are the same tag.</summary>
    Public Property ChapterTags As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property DurationDec As Decimal
        Get
            Return EndTimeDec - StartTimeDec
        End Get
    End Property

    ''' <summary>The chapter's title is its "Title" tag, which is what the chapter XML writes.</summary>
    Public Property Title As String
        Get
            Dim value As String = Nothing
            Return If(ChapterTags.TryGetValue("Title", value), value, "")
        End Get
        Set(value As String)
            ChapterTags("Title") = value
        End Set
    End Property

    ''' <summary>"hh:mm:ss.fffffff" as mkvmerge reads it in a chapter XML file.</summary>
    Public ReadOnly Property StartTimeHMS As String
        Get
            Return ToHMS(StartTimeDec)
        End Get
    End Property

    Public ReadOnly Property EndTimeHMS As String
        Get
            Return ToHMS(EndTimeDec)
        End Get
    End Property

    Private Shared Function ToHMS(pSeconds As Decimal) As String
        Return TimeSpan.FromTicks(CLng(pSeconds * TimeSpan.TicksPerSecond)).ToString("hh\:mm\:ss\.fffffff")
    End Function
End Class
