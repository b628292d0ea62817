' Downloads a file with the Downloader library's DownloadService and passes its progress on as
' ready-made text. DownloadFile fills the shared configuration, creates a new service, hooks its
' progress and completion events to private handlers, and awaits the download. Those handlers
' raise this class's DownloadProgressChanged and DownloadFileCompleted, so callers should
' subscribe before calling DownloadFile.
Imports System.ComponentModel
Imports Downloader

Public Class clsDownloadFile
    Private _currentDownloadService As DownloadService
    ''' <summary>
    ''' One configuration object is reused, and each DownloadFile call overwrites its settings
    ''' before building a new service.
    ''' </summary>
    Private _DownloadConfiguration As New DownloadConfiguration()
    Public Event DownloadProgressChanged(pProgressText As String)
    Public Event DownloadFileCompleted()

    Private Sub OnDownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
        UpdateTitleInfo(e)
    End Sub

    Private Sub OnDownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs)
        RaiseEvent DownloadFileCompleted()
    End Sub

    Private Sub UpdateTitleInfo(e As DownloadProgressChangedEventArgs)
        ' Holds bytes per second; adding 0.0001 keeps the division below from failing when the
        ' speed is zero.
        Dim megaBitsPerSeconds As Double = e.BytesPerSecondSpeed + 0.0001
        Dim remainingSeconds As Double = (e.TotalBytesToReceive - e.ReceivedBytesSize) / megaBitsPerSeconds

        Dim lMBReceived As String = CalcMemoryMensurableUnit(e.ReceivedBytesSize)
        Dim lMBTotal As String = CalcMemoryMensurableUnit(e.TotalBytesToReceive)

        Dim lPercentage As String = e.ProgressPercentage.ToString("F0")

        ' E.g. 5,242,880 of 104,857,600 bytes at 5 percent gives "5.0MB of 100.0MB downloaded - 5%
        ' complete".
        Dim lTitleInfo As String = $"{lMBReceived}MB of {lMBTotal}MB downloaded - {lPercentage}% complete"

        RaiseEvent DownloadProgressChanged(lTitleInfo)
    End Sub

    ''' <summary>
    ''' Converts bytes to mebibytes with one decimal, e.g. 1,572,864 becomes "1.5".
    ''' </summary>
    Private Function CalcMemoryMensurableUnit(bytes As Double) As String
        Dim mbSize As Double = bytes / (1024.0 * 1024.0)
        Return mbSize.ToString("F1")
    End Function

    Public Async Function DownloadFile(pUrl As String, pFileName As String) As Task(Of DownloadService)
        Dim lFile As New System.IO.FileInfo(pFileName)
        Dim lFolder As String = lFile.Directory.FullName
        If Not System.IO.Directory.Exists(lFolder) Then
        End If

        Dim _ProcessorCount As Integer = Environment.ProcessorCount

        With _DownloadConfiguration
            .BufferBlockSize = 8000
            ' Chunk count follows the core count up to a cap: 8 or more cores give 8, 1 core gives
            ' 1, and 4 cores give 4.
            If _ProcessorCount > 7 Then
                .ChunkCount = 8
            ElseIf _ProcessorCount = 1 Then
                .ChunkCount = 1
            Else
                .ChunkCount = _ProcessorCount
            End If
            ' Caps speed at 60 MiB per second; the memory buffer below is capped at 50 MiB.
            .MaximumBytesPerSecond = 1024L * 1024 * 60
            .MaxTryAgainOnFailure = 10
            .ParallelDownload = True
            .MaximumMemoryBufferBytes = 1024L * 1024 * 50
            .ReserveStorageSpaceBeforeStartingDownload = True
            .Timeout = 6000
        End With

        ' Download a file
        _currentDownloadService = New DownloadService(_DownloadConfiguration)
        AddHandler _currentDownloadService.DownloadProgressChanged, AddressOf OnDownloadProgressChanged
        AddHandler _currentDownloadService.DownloadFileCompleted, AddressOf OnDownloadFileCompleted

        ' With ConfigureAwait(False), the rest of this method does not return to the caller's
        ' synchronization context.
        Await _currentDownloadService.DownloadFileTaskAsync(pUrl, pFileName).ConfigureAwait(False)

        Return _currentDownloadService
    End Function
End Class
