' Fills each report row's caption, poster, runtime and size fields from the current data row just
' before they print. Each BeforePrint handler reads its own columns through GetCurrentColumnValue
' and the modUtils converters, and no state passes between handlers.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports DevExpress.Drawing.Printing
Imports DevExpress.XtraPrinting

Public Class XtraReporMusicVideos

    Private Sub XrLabel1_BeforePrint(sender As Object, e As CancelEventArgs) Handles XrLabel1.BeforePrint
        Try
            Dim year = modUtils.GetString(GetCurrentColumnValue("Year"))
            ' With a year the caption reads "Artist: Album (1999)". Without one it is just
            ' "Artist: Album".
            If year = "" Then
                XrLabel1.Text = GetCurrentColumnValue("Artist") & ": " & modUtils.GetString(GetCurrentColumnValue("AlbumName"))
            Else
                XrLabel1.Text = GetCurrentColumnValue("Artist") & ": " & modUtils.GetString(GetCurrentColumnValue("AlbumName")) & " (" & year & ")"
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub XrPictureBox1_BeforePrint(sender As Object, e As CancelEventArgs) Handles XrPictureBox1.BeforePrint
        Try
            Dim Poster = modUtils.GetString(GetCurrentColumnValue("Poster"))
            Dim PosterSize = modUtils.GetString(GetCurrentColumnValue("PosterSize"))
            ' Resetting first stops a row with no poster from keeping the previous row's image and
            ' border.
            XrPictureBox1.ImageUrl = ""
            XrPictureBox1.Borders = DevExpress.XtraPrinting.BorderSide.None
            If Poster <> "" Then
                XrPictureBox1.ImageUrl = IO.Path.Combine(GetCurrentColumnValue("Folder"), modUtils.GetString(GetCurrentColumnValue("Poster")))

                Dim Parts = PosterSize.Split("x")
                ' PosterSize is read as "WxH", so Ratio is height over width. "1000x1400" gives
                ' 1.4 and gets a top border, while "1000x1500" gives 1.5 and stays borderless.
                Dim Ratio = modUtils.GetInt(Parts(1)) / modUtils.GetInt(Parts(0))
                If Ratio < 1.5 Then
                    XrPictureBox1.Borders = DevExpress.XtraPrinting.BorderSide.Top
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub XrLabelRuntime_BeforePrint(sender As Object, e As CancelEventArgs) Handles XrLabelRuntime.BeforePrint
        ' Runtime is treated as seconds. For example, 5430 gives "1hr30m".
        Dim x = TimeSpan.FromSeconds(modUtils.GetSingle(GetCurrentColumnValue("Runtime")))
        XrLabelRuntime.Text = String.Format("{0:d}hr{1:d2}m", x.Hours, x.Minutes)
    End Sub

    Private Sub XrLabelMediaSize_BeforePrint(sender As Object, e As CancelEventArgs) Handles XrLabelMediaSize.BeforePrint
        ' The value is scaled by 0.001 and shown to one decimal, so 4700 shows "4.7GB".
        XrLabelMediaSize.Text = String.Format("{0:0.0}GB", modUtils.GetSingle(GetCurrentColumnValue("MediaSize")) * 0.001)
    End Sub

End Class
