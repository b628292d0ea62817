''' <summary>
''' Data holders for encoding: FileEncodeSettings pairs one input file with its clsDEEPproperties
''' and output naming, while BatcheEncodeSettings holds the batch-wide encoder folder and output
''' container choices.
''' </summary>
Friend Class FileEncodeSettings
    Public FileName As String
    Public DDEProperties As clsDEEPproperties
    Public EncodeFormat As String
    Public OutputFileNameNoExtension As String
    Public OutputFileNameEncodeInfo As String
    Public EncodeOutputFolder As String
End Class

Friend Class BatcheEncodeSettings
    Public DolbyEncoderFolder As String
    Public OutputMKV As Boolean
    Public OutputM4A As Boolean
    Public OutputMP4 As Boolean
End Class
