''' <summary>
''' Where ffmpeg is: beside the program, as everywhere else in it.
''' </summary>
Public Module modFFMPEGPath
    Public ReadOnly Property FFMPEGPath As String
        Get
            Return System.IO.Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe")
        End Get
    End Property
End Module
