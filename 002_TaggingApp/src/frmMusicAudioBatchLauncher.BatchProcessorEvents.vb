Imports System.IO

Partial Public Class frmMusicAudioBatchLauncher
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' The batch art and DR processors run on pool threads and announce each result row; the rows
    ''' reach the grid through AddNewRow.
    ''' </summary>
    Private Sub AttachBatchProcessors(sender As Object, e As EventArgs) Handles Me.Load
        AddHandler BatchAlbumArtInfoProcessor.RowProcessed, AddressOf BatchProcessorRowProcessed
        AddHandler BatchDiscArtInfoProcessor.RowProcessed, AddressOf BatchProcessorRowProcessed
        AddHandler BatchAlbumDrProcessor.RowProcessed, AddressOf BatchProcessorRowProcessed
        BatchAlbumDrProcessor.CreateNewDRFiles = chkCreateNewDRFiles.Checked
    End Sub

    Private Sub DetachBatchProcessors(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler BatchAlbumArtInfoProcessor.RowProcessed, AddressOf BatchProcessorRowProcessed
        RemoveHandler BatchDiscArtInfoProcessor.RowProcessed, AddressOf BatchProcessorRowProcessed
        RemoveHandler BatchAlbumDrProcessor.RowProcessed, AddressOf BatchProcessorRowProcessed
    End Sub

    Private Sub BatchProcessorRowProcessed(pInfo As List(Of String))
        RaiseEvent AddNewRow(pInfo)
    End Sub

    ''' <summary>"Create new DR files" makes the DR run re-measure folders that have a DR file.</summary>
    Private Sub chkCreateNewDRFiles_CheckedChangedForBatch(sender As Object, e As EventArgs) Handles chkCreateNewDRFiles.CheckedChanged
        BatchAlbumDrProcessor.CreateNewDRFiles = chkCreateNewDRFiles.Checked
    End Sub

    ''' <summary>
    ''' Silent-channel check of one media file (sox stats); its row goes into the grid.
    ''' </summary>
    Private Async Function ProcessMediaFiles(pProcessFresh As Boolean, pDirectoryPart As String, pFileNamePart As String, pProcessStatus As CommonIO.cEnumPostProcessAction) As Task(Of Boolean)
        Return Await ProcessFile(New FileInfo(Path.Combine(pDirectoryPart, pFileNamePart)))
    End Function
End Class
