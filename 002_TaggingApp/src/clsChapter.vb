''' <summary>
''' Plain data holder for one chapter: its name, number, and start, end and duration times kept as
''' text.
''' </summary>
Public Class clsChapter

    Public Property ChapterName As String = ""
    Public Property StartTime As String = ""
    Public Property EndTime As String = ""
    Public Property ChapterNo As Integer = 0
    Public Property Duration As String = ""

End Class
