''' <summary>
''' Audio and Video are independent flags, and nothing here keeps them mutually exclusive.
''' </summary>
Public Class MediaStreamInfo

    Public Property ID As Integer
    Public Property Audio As Boolean
    Public Property Video As Boolean
    Public Property Codec As String
    Public Property NoOfChannels As Integer
    Public Property Channels As String
    Public Property SampleRate As Integer
    Public Property BitDepth As Integer
    Public Property BitRate As Integer
    Public Property [Default] As Boolean
    Public Property StreamOrder As Integer

End Class
