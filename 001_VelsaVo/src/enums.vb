' Numbered selectors passed to MediaInfo queries; values count up from zero, so reordering members
' changes what gets read.
#Disable Warning IDE0060 ' Remove unused parameter
Public Enum InfoKind As UInteger
    Name
    Text
    Measure
    Options
    NameText
    MeasureText
    Info
    HowTo
    Max
End Enum

Public Enum InfoOptions As UInteger
    ShowInInform
    Reserved
    ShowInSupported
    TypeOfValue
    Max
End Enum
''' <summary>
''' Duration lookup queries General first, falling back to Audio.
''' </summary>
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
#Enable Warning IDE0060 ' Remove unused parameter
