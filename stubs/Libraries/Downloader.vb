' Stand-in for the Downloader library (not served by any registry here): DownloadService downloads one
' URL to a file over HttpClient, raising progress and completion events, as clsDownloadFile.vb uses it.
' The file comes down in one stream; ChunkCount, ParallelDownload and MaximumMemoryBufferBytes are kept
' as set but not acted on.
Imports System.ComponentModel
Imports System.Net.Http

Namespace Downloader

    Public Class DownloadConfiguration
        ''' <summary>Bytes read per block.</summary>
        Public Property BufferBlockSize As Integer = 8000
        Public Property ChunkCount As Integer = 1
        ''' <summary>Speed cap; 0 = none.</summary>
        Public Property MaximumBytesPerSecond As Long
        ''' <summary>How often a failed download is started again.</summary>
        Public Property MaxTryAgainOnFailure As Integer
        Public Property ParallelDownload As Boolean
        Public Property MaximumMemoryBufferBytes As Long
        ''' <summary>Sizes the file to the announced length before writing.</summary>
        Public Property ReserveStorageSpaceBeforeStartingDownload As Boolean
        ''' <summary>Milliseconds to wait for the answer and for each block.</summary>
        Public Property Timeout As Integer = 1000
    End Class

    Public Class DownloadProgressChangedEventArgs
        Inherits EventArgs
        Public Property TotalBytesToReceive As Long
        Public Property ReceivedBytesSize As Long
        Public Property BytesPerSecondSpeed As Double
        Public ReadOnly Property ProgressPercentage As Double
            Get
                If TotalBytesToReceive <= 0 Then Return 0
                Return ReceivedBytesSize * 100.0 / TotalBytesToReceive
            End Get
        End Property
    End Class

    Public Class DownloadService
        Private ReadOnly _Config As DownloadConfiguration

        Public Event DownloadProgressChanged As EventHandler(Of DownloadProgressChangedEventArgs)
        Public Event DownloadFileCompleted As EventHandler(Of AsyncCompletedEventArgs)

        Public Sub New(options As DownloadConfiguration)
            _Config = If(options, New DownloadConfiguration)
        End Sub

        ''' <summary>Downloads the URL to the file; retries up to MaxTryAgainOnFailure times, then throws.
        ''' DownloadFileCompleted is raised once the file is complete.</summary>
        Public Async Function DownloadFileTaskAsync(address As String, fileName As String) As Task
            Dim lTry As Integer = 0
            Do
                Try
                    Await DownloadOnce(address, fileName).ConfigureAwait(False)
                    Exit Do
                Catch ex As Exception When lTry < _Config.MaxTryAgainOnFailure
                    lTry += 1
                End Try
            Loop
            RaiseEvent DownloadFileCompleted(Me, New AsyncCompletedEventArgs(Nothing, False, Nothing))
        End Function

        Private Async Function DownloadOnce(pAddress As String, pFileName As String) As Task
            Dim lTimeout As TimeSpan = TimeSpan.FromMilliseconds(Math.Max(1, _Config.Timeout))
            Using lHttp As New HttpClient With {.Timeout = Threading.Timeout.InfiniteTimeSpan}
                Using lAnswerWait As New CancellationTokenSource(lTimeout)
                    Using lResponse = Await lHttp.GetAsync(pAddress, HttpCompletionOption.ResponseHeadersRead, lAnswerWait.Token).ConfigureAwait(False)
                        lResponse.EnsureSuccessStatusCode()
                        Dim lTotal As Long = If(lResponse.Content.Headers.ContentLength, -1L)
                        Using lIn = Await lResponse.Content.ReadAsStreamAsync().ConfigureAwait(False),
                              lOut As New FileStream(pFileName, FileMode.Create, FileAccess.Write, FileShare.None)
                            If _Config.ReserveStorageSpaceBeforeStartingDownload AndAlso lTotal > 0 Then lOut.SetLength(lTotal)
                            Dim lBuffer(Math.Max(1024, _Config.BufferBlockSize) - 1) As Byte
                            Dim lReceived As Long = 0
                            Dim lWatch = Diagnostics.Stopwatch.StartNew
                            Do
                                Dim lRead As Integer
                                Using lBlockWait As New CancellationTokenSource(lTimeout)
                                    lRead = Await lIn.ReadAsync(lBuffer, 0, lBuffer.Length, lBlockWait.Token).ConfigureAwait(False)
                                End Using
                                If lRead = 0 Then Exit Do
                                Await lOut.WriteAsync(lBuffer, 0, lRead).ConfigureAwait(False)
                                lReceived += lRead
                                Dim lSeconds As Double = Math.Max(lWatch.Elapsed.TotalSeconds, 0.001)
                                If _Config.MaximumBytesPerSecond > 0 Then
                                    ' wait until the average speed is back under the cap
                                    Dim lAhead As Double = lReceived / _Config.MaximumBytesPerSecond - lSeconds
                                    If lAhead > 0 Then Await Task.Delay(TimeSpan.FromSeconds(lAhead)).ConfigureAwait(False)
                                    lSeconds = Math.Max(lWatch.Elapsed.TotalSeconds, 0.001)
                                End If
                                RaiseEvent DownloadProgressChanged(Me, New DownloadProgressChangedEventArgs With {
                                    .TotalBytesToReceive = If(lTotal > 0, lTotal, lReceived),
                                    .ReceivedBytesSize = lReceived,
                                    .BytesPerSecondSpeed = lReceived / lSeconds})
                            Loop
                            lOut.SetLength(lReceived)
                        End Using
                    End Using
                End Using
            End Using
        End Function
    End Class

End Namespace
