''' <summary>
''' Pairs a file label from the gain report with its loudness line.
''' </summary>
Class ReplayGainFileInfo
    Public Property FileNameInfo As String
    Public Property ReplayGainInfo As String
End Class
