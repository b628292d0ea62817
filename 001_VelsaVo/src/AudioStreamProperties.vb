''' <summary>
''' Holds one audio stream's properties as read from ffprobe; Duration stays 0 when no duration line
''' is parsed.
''' </summary>
Public Class AudioStreamProperties

    Property Bitdepth As Integer
    Property SamplingRate As Integer
    Property Channels As Integer
    Property ChannelLayoutName As String
    Property ChannelLayoutChannels As String
    Property Codec As String
    Property Index As String
    Property Duration As Decimal = 0


End Class
