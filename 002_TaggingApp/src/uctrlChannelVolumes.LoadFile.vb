Imports DevExpress.XtraEditors

Partial Public Class uctrlChannelVolumes
    Inherits XtraUserControl

    ''' <summary>
    ''' Channel number (from 1) of the LFE in the FL FR FC LFE … order; files with more channels
    ''' than LFE + 1 (more than 5.0) get the corrected album DR.
    ''' </summary>
    Private _ValidZoneLFE As Integer = 4

    ''' <summary>
    ''' Loads the file set in FileName: its per-channel peak, RMS and DR, shown in the channel panels.
    ''' </summary>
    Public Async Function LoadFileAsync() As Task(Of Boolean)
        If _FileName = "" OrElse Not IO.File.Exists(_FileName) Then Return False
        Return Await GetAudioFileStats()
    End Function
End Class
