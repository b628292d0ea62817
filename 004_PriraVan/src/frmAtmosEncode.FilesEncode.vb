Partial Public Class frmAtmosEncode

    ''' <summary>
    ''' Runs the WAV to CAF step of an Atmos master (DoFileProcessAsync) through the form's ffmpeg
    ''' runner; DoEncode blocks until ffmpeg exits.
    ''' </summary>
    Friend Class clsFilesEncode
        Public Property CreateAtmosFrm As frmAtmosEncode
        Public Property FFMpegParameters As String

        Public Function DoEncode() As Boolean
            Return CreateAtmosFrm.RunFFmpegAndGetOutput(FFMpegParameters)
        End Function
    End Class

End Class
