''' <summary>
''' One chapter of a media file as ffprobe lists it, or as the chapter editor's grid holds it.
''' Times are kept as text: seconds ("956.630000") from ffprobe, "hh:mm:ss.fffffff" from the grid.
''' </summary>
Public Structure MediaFileChapter
    Public Index As Integer
    Public StartTime As String
    Public EndTime As String
    Public ChapterUID As String
    Public Title As String
End Structure
