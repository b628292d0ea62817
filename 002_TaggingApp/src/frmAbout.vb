''' <summary>
''' About dialog that shows the build's version label on load, closes on its button, and opens
''' either hyperlink label's link through the operating system shell.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' A non-empty beta version string takes precedence over the release version.
        If gBetaVersionNumber = "" Then
            lblVersionNumber.Text = gVersionNumber
        Else
            lblVersionNumber.Text = gBetaVersionNumber
        End If


    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    Private Sub HyperlinkLabelControl1_HyperlinkClick(sender As Object, e As DevExpress.Utils.HyperlinkClickEventArgs) Handles HyperlinkLabelControl1.HyperlinkClick

        Dim psi As New ProcessStartInfo
        psi.FileName = e.Link
        ' Shell execution lets the system pass the link to its default handler instead of treating
        ' it as an executable path.
        psi.UseShellExecute = True

        Process.Start(psi)

    End Sub

    Private Sub HyperlinkLabelControl3_HyperlinkClick(sender As Object, e As DevExpress.Utils.HyperlinkClickEventArgs) Handles HyperlinkLabelControl3.HyperlinkClick
        Dim psi As New ProcessStartInfo
        psi.FileName = e.Link
        psi.UseShellExecute = True

        Process.Start(psi)

    End Sub
End Class
