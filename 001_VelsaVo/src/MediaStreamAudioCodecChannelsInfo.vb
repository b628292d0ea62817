''' <summary>
''' CodecChannels is stored as given and is not derived from Codec or NoOfChannels.
''' </summary>
Public Class MediaStreamAudioCodecChannelsInfo
    Public Property CodecChannels As String
    Public Property Codec As String
    Public Property NoOfChannels As Integer
End Class
