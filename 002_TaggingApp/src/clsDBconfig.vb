''' <summary>
''' Plain data holders for a TV series and its episodes: the series object owns a list of episode
''' objects, and each episode adds file, video, audio and timing details to the descriptive fields
''' the series also has. Strings start empty and numbers at zero, so fresh instances hold no Nothing
''' values.
''' </summary>
Public Class TVSeriesProperties
    Property Title As String = ""
    Property Year As String = ""
    Property Genre As String = ""
    Property Cast As String = ""
    Property Directed As String = ""
    Property Plot As String = ""
    Property IMDB As String = ""
    Property NFOinfo As String = ""
    Property Episodes As Integer = 0
    Property Runtime As Integer = 0
    ''' <summary>
    ''' The list is created with each instance, so episodes can be added at once without setting it
    ''' up first.
    ''' </summary>
    Property EpisodesList As List(Of EpisodeProperties) = New List(Of EpisodeProperties)()
End Class

Public Class EpisodeProperties
    Property EpisodeNo As Integer = 0
    Property Season As String = ""
    Property Title As String = ""
    Property Cast As String = ""
    Property Directed As String = ""
    Property Plot As String = ""
    Property IMDB As String = ""
    Property NFOinfo As String = ""
    Property Runtime As Integer = 0
    Property Aired As String = ""
    Property FileFKey As Integer = 0
    Property FileName As String = ""
    Property Video As String = ""
    Property Audio As String = ""
    Property Duration As Single = 0.0

    ''' <summary>
    ''' DateInfo has no initialiser, so it starts as DateTime.MinValue.
    ''' </summary>
    Property DateInfo As DateTime

End Class
