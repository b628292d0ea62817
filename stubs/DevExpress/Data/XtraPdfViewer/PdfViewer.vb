' Stand-in for the DevExpress WinForms controls (not served by any registry): the PDF viewer. It does not render
' PDF; it keeps the loaded document, shows its file name and page count and opens it in the system's PDF viewer on
' request. Only the members 002_TaggingApp and 004_PriraVan use.
Imports System.Text.RegularExpressions

Namespace DevExpress.XtraPdfViewer

    Public Class PdfViewer
        Inherits UserControl

        Private ReadOnly _info As New Label With {.Dock = DockStyle.Top, .Height = 60, .TextAlign = ContentAlignment.MiddleCenter}
        Private ReadOnly _open As New Button With {.Text = "Open in the system's PDF viewer", .AutoSize = True, .Enabled = False}

        Public Sub New()
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 36}
            bar.Controls.Add(_open)
            Controls.Add(bar)
            Controls.Add(_info)
            AddHandler _open.Click, Sub() System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(DocumentFilePath) With {.UseShellExecute = True})
        End Sub

        Public ReadOnly Property DocumentFilePath As String = ""
        Public ReadOnly Property PageCount As Integer

        Public Sub LoadDocument(path As String)
            _DocumentFilePath = path
            Dim content = System.Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(path))
            _PageCount = Regex.Matches(content, "/Type\s*/Page(?!s)").Count
            _info.Text = IO.Path.GetFileName(path) & Environment.NewLine & PageCount & " page(s)"
            _open.Enabled = True
        End Sub

        Public Sub CloseDocument()
            _DocumentFilePath = ""
            _PageCount = 0
            _info.Text = ""
            _open.Enabled = False
        End Sub
    End Class
End Namespace
