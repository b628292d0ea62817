Imports System.ComponentModel

''' <summary>
''' Music albums of the catalogue: artist, album and year as the heading; genre, tracks, audio, DR,
''' duration, media, size and folder below. Bound by the file manager to a query named "Albums".
''' </summary>
Public Class xtraReportMusic

    Private Sub XrLabelTitle_BeforePrint(sender As Object, e As CancelEventArgs) Handles XrLabelTitle.BeforePrint
        Try
            Dim lTitle As String = modUtils.GetString(GetCurrentColumnValue("Artist"))
            lTitle &= ": " & modUtils.GetString(GetCurrentColumnValue("AlbumName"))
            Dim lYear As String = modUtils.GetString(GetCurrentColumnValue("Year"))
            ' With no year the parentheses are left out.
            If lYear <> "" Then lTitle &= " (" & lYear & ")"
            XrLabelTitle.Text = lTitle
        Catch ex As Exception
        End Try
    End Sub

    Private Sub XrLabelMediaSize_BeforePrint(sender As Object, e As CancelEventArgs) Handles XrLabelMediaSize.BeforePrint
        ' The stored value is scaled by 0.001, so 2500 prints "2.5GB".
        XrLabelMediaSize.Text = String.Format("{0:0.0}GB", modUtils.GetSingle(GetCurrentColumnValue("MediaSize")) * 0.001)
    End Sub

End Class
