Partial Public Class frmMusicAudioBatchLauncher

    ''' <summary>One result row: the values fill mdtSources' columns in order (Folder, FileName, then the check's values).</summary>
    Private Sub AddRowToGrid(pInfo As List(Of String))
        Dim lRow As DataRow = mdtSources.NewRow
        For i As Integer = 0 To Math.Min(pInfo.Count, mdtSources.Columns.Count) - 1
            lRow(i) = pInfo(i)
        Next
        mdtSources.Rows.Add(lRow)
    End Sub

End Class
