' Stand-in for the DevExpress WinForms controls (not served by any registry): reports. A report here is its
' bands and labels; printing it walks its data rows, fills each label from its expression bindings and
' BeforePrint handlers and writes the label texts as plain lines (preview window, text PDF). Only the members
' 002_TaggingApp and 004_PriraVan use.
Imports System.Text.RegularExpressions
Imports DevExpress.Utils
Imports DevExpress.XtraPrinting

Namespace DevExpress.XtraReports.UI

    Public Enum BandKind
        None
        TopMargin
        ReportHeader
        PageHeader
        GroupHeader
        Detail
        DetailReport
        GroupFooter
        ReportFooter
        PageFooter
        BottomMargin
    End Enum

    Public Enum XRColumnSortOrder
        None
        Ascending
        Descending
    End Enum

    Public Class StylePriority
        Public Property UseFont As Boolean = True
        Public Property UseBackColor As Boolean = True
        Public Property UseForeColor As Boolean = True
        Public Property UseTextAlignment As Boolean = True
        Public Property UseBorderColor As Boolean = True
        Public Property UseBorders As Boolean = True
        Public Property UseBorderWidth As Boolean = True
        Public Property UsePadding As Boolean = True
    End Class

    ''' <summary>Binds a property of a report control to an expression over the current row, e.g. "[Artist]".</summary>
    Public Class ExpressionBinding
        Public Sub New()
        End Sub
        Public Sub New(eventName As String, propertyName As String, expression As String)
            Me.EventName = eventName
            Me.PropertyName = propertyName
            Me.Expression = expression
        End Sub
        Public Sub New(propertyName As String, expression As String)
            Me.New("BeforePrint", propertyName, expression)
        End Sub
        Public Property EventName As String = "BeforePrint"
        Public Property PropertyName As String = ""
        Public Property Expression As String = ""
    End Class

    Public Class ExpressionBindingCollection
        Inherits List(Of ExpressionBinding)
    End Class

    Public Class XRControlCollection
        Inherits List(Of XRControl)
    End Class

    ''' <summary>A control placed on a report band.</summary>
    Public Class XRControl
        Inherits Component

        Public Property Name As String = ""
        Public Overridable Property Text As String = ""
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property Font As DevExpress.Drawing.DXFont
        Public Property ForeColor As Color = Color.Empty
        Public Property BackColor As Color = Color.Empty
        Public Property BorderColor As Color = Color.Empty
        Public Property Borders As BorderSide = BorderSide.None
        Public Property BorderWidth As Single = 1
        Public Property Padding As PaddingInfo
        Public Property TextAlignment As TextAlignment = TextAlignment.TopLeft
        Public Property Multiline As Boolean
        Public Property WordWrap As Boolean = True
        Public Property CanGrow As Boolean = True
        Public Property CanShrink As Boolean
        Public Property LocationFloat As New PointFloat(0, 0)
        Public Property SizeF As SizeF = New SizeF(100, 23)
        Public Property Dpi As Single = 100
        Public ReadOnly Property StylePriority As New StylePriority
        Public ReadOnly Property ExpressionBindings As New ExpressionBindingCollection
        Public ReadOnly Property Controls As New XRControlCollection

        Public Property HeightF As Single
            Get
                Return SizeF.Height
            End Get
            Set(value As Single)
                SizeF = New SizeF(SizeF.Width, value)
            End Set
        End Property

        Public Property WidthF As Single
            Get
                Return SizeF.Width
            End Get
            Set(value As Single)
                SizeF = New SizeF(value, SizeF.Height)
            End Set
        End Property

        Public Event BeforePrint As CancelEventHandler

        ''' <summary>Fills the control for the report's current row; False when a handler cancels it.</summary>
        Friend Overridable Function PrepareForRow(report As XtraReport) As Boolean
            For Each b In ExpressionBindings
                If String.Equals(b.PropertyName, "Text", StringComparison.OrdinalIgnoreCase) Then Text = report.Evaluate(b.Expression)
                If String.Equals(b.PropertyName, "ImageUrl", StringComparison.OrdinalIgnoreCase) AndAlso TypeOf Me Is XRPictureBox Then CType(Me, XRPictureBox).ImageUrl = report.Evaluate(b.Expression)
            Next
            Dim e As New CancelEventArgs
            RaiseEvent BeforePrint(Me, e)
            Return Not e.Cancel AndAlso Visible
        End Function

        ''' <summary>The text this control prints.</summary>
        Friend Overridable Function PrintedText() As String
            Return If(Text, "")
        End Function
    End Class

    Public Class XRLabel
        Inherits XRControl
    End Class

    Public Class XRPictureBox
        Inherits XRControl
        Public Property ImageUrl As String = ""
        Public Property Image As Image
        Public Property Sizing As ImageSizeMode = ImageSizeMode.Normal
        Public Property ImageAlignment As ImageAlignment = ImageAlignment.Default

        Friend Overrides Function PrintedText() As String
            Return If(String.IsNullOrEmpty(ImageUrl), "", "[image " & Path.GetFileName(ImageUrl) & "]")
        End Function
    End Class

    Public Class Band
        Inherits XRControl
        Public Overridable ReadOnly Property BandKind As BandKind
            Get
                Return BandKind.None
            End Get
        End Property
    End Class

    Public Class TopMarginBand
        Inherits Band
        Public Overrides ReadOnly Property BandKind As BandKind
            Get
                Return BandKind.TopMargin
            End Get
        End Property
    End Class

    Public Class BottomMarginBand
        Inherits Band
        Public Overrides ReadOnly Property BandKind As BandKind
            Get
                Return BandKind.BottomMargin
            End Get
        End Property
    End Class

    Public Class GroupField
        Public Sub New()
        End Sub
        Public Sub New(fieldName As String)
            Me.New(fieldName, XRColumnSortOrder.Ascending)
        End Sub
        Public Sub New(fieldName As String, sortOrder As XRColumnSortOrder)
            Me.FieldName = fieldName
            Me.SortOrder = sortOrder
        End Sub
        Public Property FieldName As String = ""
        Public Property SortOrder As XRColumnSortOrder = XRColumnSortOrder.Ascending
    End Class

    Public Class GroupFieldCollection
        Inherits List(Of GroupField)
    End Class

    Public Class DetailBand
        Inherits Band
        Public ReadOnly Property SortFields As New GroupFieldCollection
        Public Overrides ReadOnly Property BandKind As BandKind
            Get
                Return BandKind.Detail
            End Get
        End Property
    End Class

    Public Class BandCollection
        Inherits List(Of Band)

        Default Public Overloads ReadOnly Property Item(kind As BandKind) As Band
            Get
                Return Me.FirstOrDefault(Function(b) b.BandKind = kind)
            End Get
        End Property

        Public Function GetBandByType(type As Type) As Band
            Return Me.FirstOrDefault(Function(b) type.IsInstanceOfType(b))
        End Function
    End Class

    ''' <summary>A report: bands of controls over the rows of its data source.</summary>
    Public Class XtraReport
        Inherits Band
        Implements ISupportInitialize

        Private _current As Object

        Public ReadOnly Property Bands As New BandCollection
        Public ReadOnly Property ComponentStorage As New List(Of IComponent)
        Public Property DataSource As Object
        Public Property DataMember As String = ""
        Public Property Margins As DevExpress.Drawing.DXMargins
        Public Property Version As String = ""
        Public Property PageWidth As Integer = 850
        Public Property PageHeight As Integer = 1100
        Public Property Landscape As Boolean
        Public Property PaperKind As System.Drawing.Printing.PaperKind = System.Drawing.Printing.PaperKind.Letter
        Public Property DisplayName As String = ""
        Public Property ReportPrintOptions As Object

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>The rows of the data source (a SqlDataSource is queried for the query named DataMember), in the detail band's sort order.</summary>
        Public Function GetRows() As List(Of Object)
            Dim ds = DataSource
            Dim sql = TryCast(ds, DevExpress.DataAccess.Sql.SqlDataSource)
            Dim rows As List(Of Object)
            If sql IsNot Nothing Then
                rows = sql.GetTable(DataMember).DefaultView.Cast(Of Object).ToList()
            ElseIf ds Is Nothing Then
                rows = New List(Of Object)
            Else
                If TypeOf ds Is DataSet Then
                    Dim set1 = CType(ds, DataSet)
                    ds = If(set1.Tables.Contains(DataMember), set1.Tables(DataMember), set1.Tables(0))
                End If
                If TypeOf ds Is IListSource Then ds = CType(ds, IListSource).GetList()
                rows = If(TypeOf ds Is IEnumerable, CType(ds, IEnumerable).Cast(Of Object).ToList(), New List(Of Object) From {ds})
            End If
            Dim detail = TryCast(Bands(BandKind.Detail), DetailBand)
            If detail IsNot Nothing AndAlso detail.SortFields.Count > 0 Then
                Dim sorted As IOrderedEnumerable(Of Object) = Nothing
                For Each f In detail.SortFields
                    Dim field = f.FieldName
                    Dim key As Func(Of Object, Object) = Function(r) ValueOf(r, field)
                    Dim cmp = Comparer(Of Object).Create(AddressOf CompareValues)
                    If sorted Is Nothing Then
                        sorted = If(f.SortOrder = XRColumnSortOrder.Descending, rows.OrderByDescending(key, cmp), rows.OrderBy(key, cmp))
                    Else
                        sorted = If(f.SortOrder = XRColumnSortOrder.Descending, sorted.ThenByDescending(key, cmp), sorted.ThenBy(key, cmp))
                    End If
                Next
                rows = sorted.ToList()
            End If
            Return rows
        End Function

        Private Shared Function CompareValues(x As Object, y As Object) As Integer
            Dim xn = x Is Nothing OrElse x Is DBNull.Value
            Dim yn = y Is Nothing OrElse y Is DBNull.Value
            If xn OrElse yn Then Return If(xn, 0, 1) - If(yn, 0, 1)
            If x.GetType() Is y.GetType() AndAlso TypeOf x Is IComparable Then Return CType(x, IComparable).CompareTo(y)
            Return String.Compare(x.ToString(), y.ToString(), StringComparison.CurrentCultureIgnoreCase)
        End Function

        Private Shared Function ValueOf(row As Object, field As String) As Object
            If row Is Nothing Then Return Nothing
            Dim drv = TryCast(row, DataRowView)
            If drv IsNot Nothing Then Return If(drv.Row.Table.Columns.Contains(field), drv(field), Nothing)
            Dim dr = TryCast(row, DataRow)
            If dr IsNot Nothing Then Return If(dr.Table.Columns.Contains(field), dr(field), Nothing)
            Return TypeDescriptor.GetProperties(row).Find(field, True)?.GetValue(row)
        End Function

        ''' <summary>The value of a field of the row being printed.</summary>
        Public Function GetCurrentColumnValue(fieldName As String) As Object
            Dim v = ValueOf(_current, fieldName)
            Return If(v Is DBNull.Value, Nothing, v)
        End Function

        Public Function GetCurrentColumnValue(Of T)(fieldName As String) As T
            Return CType(GetCurrentColumnValue(fieldName), T)
        End Function

        Public Function GetCurrentRow() As Object
            Return _current
        End Function

        ''' <summary>Evaluates an expression of [Field] references and text against the current row.</summary>
        Friend Function Evaluate(expression As String) As String
            If String.IsNullOrEmpty(expression) Then Return ""
            Return Regex.Replace(expression, "\[([^\]]+)\]", Function(m) Convert.ToString(GetCurrentColumnValue(m.Groups(1).Value)))
        End Function

        ''' <summary>The printed report as text: for each row the texts of the detail band's controls, top to bottom.</summary>
        Friend Function CreatePlainLines() As List(Of String)
            Dim lines As New List(Of String)
            Dim detail = Bands(BandKind.Detail)
            For Each row In GetRows()
                _current = row
                If detail Is Nothing Then Continue For
                Dim placed As New List(Of (Y As Single, X As Single, Text As String))
                For Each c In detail.Controls
                    If Not c.PrepareForRow(Me) Then Continue For
                    Dim t = c.PrintedText()
                    If t <> "" Then placed.Add((c.LocationFloat.Y, c.LocationFloat.X, t))
                Next
                For Each lineGroup In placed.OrderBy(Function(p) p.Y).ThenBy(Function(p) p.X).GroupBy(Function(p) CInt(p.Y / 12))
                    lines.AddRange(String.Join("   ", lineGroup.Select(Function(p) p.Text)).Split({vbCrLf, vbLf}, StringSplitOptions.None))
                Next
                lines.Add("")
            Next
            _current = Nothing
            Return lines
        End Function

        Public Sub CreateDocument()
        End Sub

        Public Sub CreateDocument(buildForInstantPreview As Boolean)
        End Sub

        Public Sub ExportToPdf(path As String)
            PlainExport.WritePdf(path, CreatePlainLines())
        End Sub

        Public Sub ExportToText(path As String)
            File.WriteAllLines(path, CreatePlainLines())
        End Sub

        Public Sub ShowPreview()
            Dim tool As New ReportPrintTool(Me)
            tool.ShowPreview()
        End Sub

        Public Sub ShowPreviewDialog()
            Dim tool As New ReportPrintTool(Me)
            tool.ShowPreviewDialog()
        End Sub

        Public Sub Print()
            Dim tool As New ReportPrintTool(Me)
            tool.Print()
        End Sub
    End Class

    ''' <summary>Previews, prints and exports a report (as the text lines of its rows).</summary>
    Public Class ReportPrintTool
        Inherits PrintTool

        Public Sub New(report As XtraReport)
            Me.New(report, True)
        End Sub

        Public Sub New(report As XtraReport, createDocument As Boolean)
            MyBase.New(New PrintingSystemBase, If(report.DisplayName <> "", report.DisplayName, If(report.Name <> "", report.Name, report.GetType().Name)), Function() report.CreatePlainLines())
            Me.Report = report
        End Sub

        Public ReadOnly Property Report As XtraReport
    End Class
End Namespace
