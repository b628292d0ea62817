Imports System.ComponentModel

''' <summary>
''' TV series of the catalogue: series name as the heading; genre, episodes, cast, plot, video,
''' audio, media, size and folder below. Bound by the file manager to a query named "TVSeriesList".
''' </summary>
Public Class XtraReportTVSeries

    Private Sub XrLabelMediaSize_BeforePrint(sender As Object, e As CancelEventArgs) Handles XrLabelMediaSize.BeforePrint
        ' The stored value is scaled by 0.001, so 2500 prints "2.5GB".
        XrLabelMediaSize.Text = String.Format("{0:0.0}GB", modUtils.GetSingle(GetCurrentColumnValue("MediaSize")) * 0.001)
    End Sub

End Class
