''' <summary>
''' Three UInteger enumerations list stream kinds, info kinds and info options, each ending in Max,
''' its member count.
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
