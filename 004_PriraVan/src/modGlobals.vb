Imports System.Collections.Concurrent
Imports System.Runtime.CompilerServices
Imports System.Threading

''' <summary>
''' Program-wide values of PriraVan (settings folder, version, Dolby Reference Player folder, decoder
''' log) and the helpers its forms call that need its own types.
''' </summary>
Module modGlobals

    ''' <summary>Folder of the settings file (AtmosHelper9Settings.xml).</summary>
    Friend gAppDataPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "EVDETRA", "Settings")
    Friend gVersionNumber As String = GetType(modGlobals).Assembly.GetName().Version.ToString
    ''' <summary>Shown instead of gVersionNumber when not empty.</summary>
    Friend gBetaVersionNumber As String = ""
    ''' <summary>Folder of the Dolby Reference Player (gst-launch-1.0.exe and gst-plugins), setting "DolbyRefPlayerFolder".</summary>
    Friend gDolbyRefPlayerFolder As String = ""
    ''' <summary>Lines logged during a decode run; gLogFileName is where the run's log belongs.</summary>
    Friend gLogList As New ConcurrentBag(Of String)
    Friend gLogFileName As String = ""

    ''' <summary>The audio streams MediaInfo finds in the file, numbered from 0; Nothing when the file cannot be read.</summary>
    Friend Function GetMediaAudioStreamInfo(pFileName As String) As List(Of clsAudioStream)
        Try
            Using MI As New MediaInfo(pFileName)
                Dim lStreams As New List(Of clsAudioStream)
                Dim lVideoCount As Integer = GetInt(MI.Get_(StreamKind.General, 0, "VideoCount", InfoKind.Text, InfoKind.Name))
                For i As Integer = 0 To GetInt(MI.Get_(StreamKind.General, 0, "AudioCount", InfoKind.Text, InfoKind.Name)) - 1
                    Dim lStream As New clsAudioStream With {
                        .StreamNo = i,
                        .VideoCount = lVideoCount,
                        .CodecID = MI.Get_(StreamKind.Audio, i, "CodecID", InfoKind.Text, InfoKind.Name),
                        .Format = MI.Get_(StreamKind.Audio, i, "Format", InfoKind.Text, InfoKind.Name),
                        .FormatProfile = MI.Get_(StreamKind.Audio, i, "Format_Profile", InfoKind.Text, InfoKind.Name),
                        .BitDepth = MI.Get_(StreamKind.Audio, i, "BitDepth", InfoKind.Text, InfoKind.Name),
                        .SamplingRate = MI.Get_(StreamKind.Audio, i, "SamplingRate", InfoKind.Text, InfoKind.Name),
                        .Channels = MI.Get_(StreamKind.Audio, i, "Channel(s)", InfoKind.Text, InfoKind.Name),
                        .ChannelPositions = MI.Get_(StreamKind.Audio, i, "ChannelPositions", InfoKind.Text, InfoKind.Name),
                        .CompressionMode = MI.Get_(StreamKind.Audio, i, "Compression_Mode", InfoKind.Text, InfoKind.Name),
                        .DialNorm = MI.Get_(StreamKind.Audio, i, "dialnorm", InfoKind.Text, InfoKind.Name)}
                    ' e.g. "Dolby TrueHD with Dolby Atmos (MLP FBA 16-ch) 8Ch 48 kHz Lossless"
                    lStream.StreamInfo = String.Join(" ", {MI.Get_(StreamKind.Audio, i, "Format_Commercial_IfAny", InfoKind.Text, InfoKind.Name),
                        "(" & String.Join(" ", {lStream.Format, lStream.FormatProfile}.Where(Function(s) s <> "")) & ")",
                        lStream.Channels & "Ch", (GetInt(lStream.SamplingRate) / 1000) & " kHz", lStream.CompressionMode}.Where(Function(s) s.Trim <> ""))
                    lStreams.Add(lStream)
                Next
                Return lStreams
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' CancellationTokenSource.TryReset of newer .NET: a source that has not been cancelled can be
    ''' used again (True); a cancelled one cannot (False).
    ''' </summary>
    <Extension>
    Friend Function TryReset(pSource As CancellationTokenSource) As Boolean
        Return Not pSource.IsCancellationRequested
    End Function

End Module
