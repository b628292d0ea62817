''' <summary>
''' Options for a stereo track mixed down from a multichannel file (quad, 5.0, 5.1 or 7.1). The
''' stereo file is written into a Remixed folder beside the source, which is left as it is.
''' </summary>
Public Class SevenPointOneMixingOptions
    Public _FilePath As String = ""
    ''' <summary>Output rate in Hz ("" keeps the source's).</summary>
    Public ResampleRate As String = ""
    ''' <summary>Output bit depth, e.g. "16" or "24" ("" keeps the source's).</summary>
    Public ResampleBitRate As String = ""

    Public Function CreateRemixedStereoTrack() As Boolean
        Return New clsConversion().RemixMCHtoStereo(_FilePath, "", ResampleRate, ResampleBitRate, "#REMIXED#")
    End Function
End Class
