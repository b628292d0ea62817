''' <summary>
''' Defines UInteger-backed enumerations selecting info kinds, option columns and stream kinds, plus
''' structures grouping media tag text with file count, total duration and latest date, and codec
''' properties kept as strings.
''' </summary>
Public Enum InfoKind As UInteger
    Name
    Text
    Measure
    Options
    NameText
    MeasureText
    Info
    HowTo
    ''' <summary>
    ''' Values count from zero, so Max is 8, the number of kinds above it.
    ''' </summary>
    Max
End Enum

Public Enum InfoOptions As UInteger
    ShowInInform
    Reserved
    ShowInSupported
    TypeOfValue
    Max
End Enum

Public Enum StreamKind As UInteger
    General
    Visual
    Audio
    Text
    Chapters
    Image
    Menu
    Max
End Enum

Friend Structure MediaTags
    Dim Title As String
    Dim Year As String
    Dim Artist As String
    Dim Album As String
    Dim Genre As String
    Dim Comment As String
    Dim NoOfMediaFiles As Integer
    Dim TotalDuration As Single
    Dim LatestDate As DateTime
End Structure

Friend Structure MediaCodecInfo
    Dim Info As String
    Dim BitDepth As String
    Dim SamplingRate As String
    Dim Bitrate As String
    Dim Resolution As String
End Structure
