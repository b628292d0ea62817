' Stand-in for the DevExpress WinForms controls (not served by any registry): printing. A document here is plain
' text lines (a grid's rows, a report's fields); the preview shows them, export writes them as CSV, XLSX, HTML,
' text or a simple text PDF. Only the members 002_TaggingApp and 004_PriraVan use.
Imports System.Drawing.Printing
Imports System.IO.Compression
Imports System.Net
Imports System.Text
Imports System.Xml.Linq

Namespace DevExpress.XtraPrinting

    Public Enum TextAlignment
        TopLeft = 1
        TopCenter = 2
        TopRight = 4
        MiddleLeft = 16
        MiddleCenter = 32
        MiddleRight = 64
        BottomLeft = 256
        BottomCenter = 512
        BottomRight = 1024
        TopJustify = 2048
        MiddleJustify = 4096
        BottomJustify = 8192
    End Enum

    <Flags>
    Public Enum BorderSide
        None = 0
        Left = 1
        Top = 2
        Right = 4
        Bottom = 8
        All = 15
    End Enum

    Public Enum ImageSizeMode
        Normal
        StretchImage
        AutoSize
        CenterImage
        ZoomImage
        Squeeze
        Cover
        Tile
    End Enum

    Public Enum ImageAlignment
        [Default]
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleCenter
        MiddleRight
        BottomLeft
        BottomCenter
        BottomRight
    End Enum

    ''' <summary>Padding of a report control, in hundredths of an inch at the given dpi.</summary>
    Public Structure PaddingInfo
        Public Sub New(left As Integer, right As Integer, top As Integer, bottom As Integer, dpi As Single)
            Me.Left = left : Me.Right = right : Me.Top = top : Me.Bottom = bottom : Me.Dpi = dpi
        End Sub
        Public Sub New(left As Integer, right As Integer, top As Integer, bottom As Integer)
            Me.New(left, right, top, bottom, 100.0F)
        End Sub
        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer
        Public Property Dpi As Single
        Public Property All As Integer
            Get
                Return If(Left = Right AndAlso Right = Top AndAlso Top = Bottom, Left, -1)
            End Get
            Set(value As Integer)
                Left = value : Right = value : Top = value : Bottom = value
            End Set
        End Property
    End Structure

    Public Class XtraPageSettingsBase
        Public Property LeftMargin As Integer = 100
        Public Property RightMargin As Integer = 100
        Public Property TopMargin As Integer = 100
        Public Property BottomMargin As Integer = 100
        Public Property Landscape As Boolean
        Public Property PaperKind As PaperKind = PaperKind.A4
    End Class

    ''' <summary>The page settings of a printed grid or report (kept; the plain preview does not lay pages out).</summary>
    Public Class PrintingSystemBase
        Inherits Component
        Public ReadOnly Property PageSettings As New XtraPageSettingsBase
        Public Property Document As Object
    End Class

    Public Class PrintingSystem
        Inherits PrintingSystemBase
    End Class

    ''' <summary>Shows, prints or exports a document of plain text lines.</summary>
    Public Class PrintTool
        Implements IDisposable

        Private ReadOnly _lines As Func(Of List(Of String))

        Public Sub New(printingSystem As PrintingSystemBase)
            Me.New(printingSystem, "", New List(Of String))
        End Sub

        Friend Sub New(printingSystem As PrintingSystemBase, title As String, lines As List(Of String))
            Me.New(printingSystem, title, Function() lines)
        End Sub

        Friend Sub New(printingSystem As PrintingSystemBase, title As String, lines As Func(Of List(Of String)))
            Me.PrintingSystem = printingSystem
            Me.Title = title
            _lines = lines
        End Sub

        Public ReadOnly Property PrintingSystem As PrintingSystemBase
        Public Property Title As String

        Public Sub ShowPreview()
            PlainPreview.Show(Title, _lines(), False, PrintingSystem?.PageSettings)
        End Sub

        Public Sub ShowPreviewDialog()
            PlainPreview.Show(Title, _lines(), True, PrintingSystem?.PageSettings)
        End Sub

        Public Sub ShowRibbonPreview()
            ShowPreview()
        End Sub

        Public Sub ShowRibbonPreviewDialog()
            ShowPreviewDialog()
        End Sub

        Public Sub Print()
            PlainPreview.PrintLines(Title, _lines(), False, PrintingSystem?.PageSettings)
        End Sub

        Public Function PrintDialog() As Boolean?
            Return PlainPreview.PrintLines(Title, _lines(), True, PrintingSystem?.PageSettings)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A window showing the document's lines, with Save as PDF and Print.</summary>
    Friend NotInheritable Class PlainPreview
        Private Sub New()
        End Sub

        Public Shared Sub Show(title As String, lines As List(Of String), modal As Boolean, Optional settings As XtraPageSettingsBase = Nothing)
            Dim f As New Form With {.Text = If(String.IsNullOrEmpty(title), "Print Preview", title & " - Print Preview"), .Size = New Size(900, 650), .StartPosition = FormStartPosition.CenterParent}
            Dim box As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill,
                                         .Font = New Font(FontFamily.GenericMonospace, 9.0F), .Text = String.Join(Environment.NewLine, lines)}
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}
            Dim save As New Button With {.Text = "Save as PDF...", .AutoSize = True}
            Dim print As New Button With {.Text = "Print...", .AutoSize = True}
            AddHandler save.Click, Sub()
                                       Using d As New SaveFileDialog With {.Filter = "PDF (*.pdf)|*.pdf", .FileName = If(String.IsNullOrEmpty(title), "Document", title) & ".pdf"}
                                           If d.ShowDialog(f) = DialogResult.OK Then PlainExport.WritePdf(d.FileName, lines)
                                       End Using
                                   End Sub
            AddHandler print.Click, Sub() PrintLines(title, lines, True, settings)
            bar.Controls.AddRange({save, print})
            f.Controls.Add(box)
            f.Controls.Add(bar)
            If modal Then f.ShowDialog() Else f.Show()
        End Sub

        Public Shared Function PrintLines(title As String, lines As List(Of String), withDialog As Boolean, Optional settings As XtraPageSettingsBase = Nothing) As Boolean?
            Dim doc As New PrintDocument With {.DocumentName = If(title, "")}
            If settings IsNot Nothing Then
                doc.DefaultPageSettings.Landscape = settings.Landscape
                doc.DefaultPageSettings.Margins = New Margins(settings.LeftMargin, settings.RightMargin, settings.TopMargin, settings.BottomMargin)
            End If
            Dim font As New Font(FontFamily.GenericMonospace, 8.0F)
            Dim index = 0
            AddHandler doc.PrintPage, Sub(s, e)
                                          Dim y As Single = e.MarginBounds.Top
                                          Dim h = font.GetHeight(e.Graphics)
                                          While index < lines.Count AndAlso y + h <= e.MarginBounds.Bottom
                                              e.Graphics.DrawString(lines(index), font, Brushes.Black, e.MarginBounds.Left, y)
                                              y += h
                                              index += 1
                                          End While
                                          e.HasMorePages = index < lines.Count
                                      End Sub
            Try
                If withDialog Then
                    Using d As New PrintDialog With {.Document = doc, .UseEXDialog = True}
                        If d.ShowDialog() <> DialogResult.OK Then Return False
                    End Using
                End If
                doc.Print()
                Return True
            Catch ex As Exception
                MessageBox.Show("Printing failed: " & ex.Message, "Print", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End Try
        End Function
    End Class

    ''' <summary>Writes a table of texts (first row = captions) or text lines to the plain file formats.</summary>
    Friend Module PlainExport

        ''' <summary>The table as aligned text lines, each column as wide as its widest text (at most 40).</summary>
        Public Function ToLines(table As List(Of String())) As List(Of String)
            Dim lines As New List(Of String)
            If table.Count = 0 Then Return lines
            Dim n = table.Max(Function(r) r.Length)
            Dim widths(n - 1) As Integer
            For Each r In table
                For i = 0 To r.Length - 1
                    widths(i) = Math.Min(40, Math.Max(widths(i), If(r(i), "").Length))
                Next
            Next
            For Each r In table
                Dim sb As New StringBuilder
                For i = 0 To r.Length - 1
                    Dim t = If(r(i), "").Replace(vbCr, " ").Replace(vbLf, " ")
                    If t.Length > widths(i) Then t = t.Substring(0, widths(i))
                    sb.Append(t.PadRight(widths(i))).Append("  ")
                Next
                lines.Add(sb.ToString().TrimEnd())
                If lines.Count = 1 Then lines.Add(New String("-"c, lines(0).Length))
            Next
            Return lines
        End Function

        Public Sub WriteCsv(path As String, table As List(Of String()))
            Dim sb As New StringBuilder
            For Each r In table
                sb.AppendLine(String.Join(",", r.Select(Function(t) """" & If(t, "").Replace("""", """""") & """")))
            Next
            File.WriteAllText(path, sb.ToString(), New UTF8Encoding(True))
        End Sub

        Public Sub WriteText(path As String, table As List(Of String()))
            File.WriteAllLines(path, ToLines(table))
        End Sub

        Public Sub WriteHtml(path As String, title As String, table As List(Of String()))
            Dim sb As New StringBuilder("<!DOCTYPE html><html><head><meta charset=""utf-8""><title>")
            sb.Append(WebUtility.HtmlEncode(If(title, ""))).AppendLine("</title></head><body><table border=""1"" cellspacing=""0"">")
            For i = 0 To table.Count - 1
                Dim tag = If(i = 0, "th", "td")
                sb.Append("<tr>")
                For Each t In table(i)
                    sb.Append("<").Append(tag).Append(">").Append(WebUtility.HtmlEncode(If(t, ""))).Append("</").Append(tag).Append(">")
                Next
                sb.AppendLine("</tr>")
            Next
            sb.AppendLine("</table></body></html>")
            File.WriteAllText(path, sb.ToString())
        End Sub

        ''' <summary>A one-sheet workbook with every cell as text.</summary>
        Public Sub WriteXlsx(path As String, table As List(Of String()))
            Dim main As XNamespace = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
            Dim rel As XNamespace = "http://schemas.openxmlformats.org/package/2006/relationships"
            Dim ct As XNamespace = "http://schemas.openxmlformats.org/package/2006/content-types"
            Dim r As XNamespace = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
            Dim types = New XElement(ct + "Types",
                New XElement(ct + "Default", New XAttribute("Extension", "rels"), New XAttribute("ContentType", "application/vnd.openxmlformats-package.relationships+xml")),
                New XElement(ct + "Default", New XAttribute("Extension", "xml"), New XAttribute("ContentType", "application/xml")),
                New XElement(ct + "Override", New XAttribute("PartName", "/xl/workbook.xml"), New XAttribute("ContentType", "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml")),
                New XElement(ct + "Override", New XAttribute("PartName", "/xl/worksheets/sheet1.xml"), New XAttribute("ContentType", "application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml")))
            Dim rootRels = New XElement(rel + "Relationships", New XElement(rel + "Relationship", New XAttribute("Id", "rId1"),
                New XAttribute("Type", "http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"), New XAttribute("Target", "xl/workbook.xml")))
            Dim workbook = New XElement(main + "workbook", New XAttribute(XNamespace.Xmlns + "r", r.NamespaceName),
                New XElement(main + "sheets", New XElement(main + "sheet", New XAttribute("name", "Sheet1"), New XAttribute("sheetId", "1"), New XAttribute(r + "id", "rId1"))))
            Dim bookRels = New XElement(rel + "Relationships", New XElement(rel + "Relationship", New XAttribute("Id", "rId1"),
                New XAttribute("Type", "http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"), New XAttribute("Target", "worksheets/sheet1.xml")))
            Dim sheet = New XElement(main + "worksheet", New XElement(main + "sheetData",
                table.Select(Function(row) New XElement(main + "row",
                    row.Select(Function(t) New XElement(main + "c", New XAttribute("t", "inlineStr"), New XElement(main + "is", New XElement(main + "t", If(t, "")))))))))
            If File.Exists(path) Then File.Delete(path)
            Using zip = ZipFile.Open(path, ZipArchiveMode.Create)
                For Each part In {("[Content_Types].xml", types), ("_rels/.rels", rootRels), ("xl/workbook.xml", workbook), ("xl/_rels/workbook.xml.rels", bookRels), ("xl/worksheets/sheet1.xml", sheet)}
                    Using s = zip.CreateEntry(part.Item1).Open()
                        part.Item2.Save(s)
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>A PDF of the text lines in Courier, 64 lines to an A4 page.</summary>
        Public Sub WritePdf(path As String, lines As List(Of String))
            Const perPage = 64
            Dim pages = Math.Max(1, CInt(Math.Ceiling(lines.Count / perPage)))
            Dim objects As New List(Of String) From {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [" & String.Join(" ", Enumerable.Range(0, pages).Select(Function(p) (4 + p * 2) & " 0 R")) & "] /Count " & pages & " >>",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>"}
            For p = 0 To pages - 1
                Dim sb As New StringBuilder("BT /F1 8 Tf 10 TL 36 806 Td")
                For Each line In lines.Skip(p * perPage).Take(perPage)
                    Dim t = If(line.Length > 130, line.Substring(0, 130), line)
                    sb.Append(" (").Append(t.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")).Append(") Tj T*")
                Next
                sb.Append(" ET")
                Dim content = sb.ToString()
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (5 + p * 2) & " 0 R >>")
                objects.Add("<< /Length " & Encoding.GetEncoding(1252).GetByteCount(content) & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream")
            Next
            Dim enc = Encoding.GetEncoding(1252)
            Using fs As New FileStream(path, FileMode.Create)
                Dim offsets As New List(Of Long)
                Dim write = Sub(s As String)
                                Dim b = enc.GetBytes(s)
                                fs.Write(b, 0, b.Length)
                            End Sub
                write("%PDF-1.4" & vbLf)
                For i = 0 To objects.Count - 1
                    offsets.Add(fs.Position)
                    write((i + 1) & " 0 obj" & vbLf & objects(i) & vbLf & "endobj" & vbLf)
                Next
                Dim xref = fs.Position
                write("xref" & vbLf & "0 " & (objects.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each o In offsets
                    write(o.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                write("trailer" & vbLf & "<< /Size " & (objects.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            End Using
        End Sub
    End Module
End Namespace
