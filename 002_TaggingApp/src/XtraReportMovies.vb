Imports System.ComponentModel

''' <summary>
''' Movies of the catalogue: title and year as the heading; genre, director, cast, plot, video,
''' audio, runtime, media, size and folder below. Bound by the file manager to a query named
''' "Movies".
''' </summary>
Public Class XtraReportMovies

    Private Sub XrLabelTitle_BeforePrint(sender As Object, e As CancelEventArgs) Handles XrLabelTitle.BeforePrint
        Try
            Dim lTitle As String = modUtils.GetString(GetCurrentColumnValue("MovieName"))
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

    Private Sub XrLabelRuntime_BeforePrint(sender As Object, e As CancelEventArgs) Handles XrLabelRuntime.BeforePrint
        ' Runtime is read as seconds, so 5400 prints "1hr30m".
        Dim x = TimeSpan.FromSeconds(modUtils.GetSingle(GetCurrentColumnValue("Runtime")))
        XrLabelRuntime.Text = String.Format("{0:d}hr{1:d2}m", x.Hours, x.Minutes)
    End Sub

End Class
