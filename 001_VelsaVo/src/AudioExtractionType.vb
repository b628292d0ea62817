''' <summary>
''' One way of extracting audio from a Matroska file, as listed by MatroskaAudioExtraction.
''' </summary>
Public Class AudioExtractionType
    Public Property ID As Integer
    Public Property Description As String = ""
    Public Property AllowableCodecs As String = ""
End Class
