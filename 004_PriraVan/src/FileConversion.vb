''' <summary>
''' Plain data holders for decoding: FileDecodeSettings carries one input file's decode choices, and
''' BatcheDecodeSettings carries choices shared by a whole batch, with output and gain defaults set
''' on its fields.
''' </summary>
Friend Class FileDecodeSettings
Public FileName As String
Public FolderName As String
Public AtmosStreamType As String
Public AtmosStreamNo As Integer
Public DialNorm As String
Public ChannelConfigID As Integer
Public TruehdDecPresentation As Integer
End Class

Friend Class BatcheDecodeSettings
Public ChannelConfigID As Integer
Public TruehdDecPresentation As Integer
Public DialNorm As String
Public CreateMCHInterleavedOutput As Boolean = True
Public RearChannelsBeforeSides As Boolean = False
Public SplitMKVIntoChapterFiles As Boolean = False
Public ApplyAutoGain As Boolean = False
Public TargetPeakGain As Decimal = -1
Public ChannelGain As Decimal = 0
End Class
