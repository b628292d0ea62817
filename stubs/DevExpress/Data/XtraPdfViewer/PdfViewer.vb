' Stand-in for the DevExpress WinForms controls (not served by any registry): the PDF viewer. It does not render
' PDF; it keeps the loaded document and shows its file name and page count. Only the members 002_TaggingApp and
' 004_PriraVan use.
Imports System.Text.RegularExpressions

Namespace DevExpress.XtraPdfViewer

    Public Class PdfViewer
        Inherits UserControl

        Private ReadOnly _info As New Label With {.Dock = DockStyle.Top, .Height = 60, .TextAlign = ContentAlignment.MiddleCenter}

        Public Sub New()
            Controls.Add(_info)
        End Sub

        Public ReadOnly Property DocumentFilePath As String = ""
        Public ReadOnly Property PageCount As Integer

        Public Sub LoadDocument(path As String)
            _DocumentFilePath = path
            Dim content = System.Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(path))
            _PageCount = Regex.Matches(content, "/Type\s*/Page(?!s)").Count
            _info.Text = IO.Path.GetFileName(path) & Environment.NewLine & PageCount & " page(s)"
        End Sub

        Public Sub CloseDocument()
            _DocumentFilePath = ""
            _PageCount = 0
            _info.Text = ""
        End Sub
    End Class
End Namespace
