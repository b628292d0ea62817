' Stand-in for the DevExpress controls: list boxes, message boxes, dialogs, global settings and the Control.BeginInvokeSafe extension.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.TableLayout

Namespace DevExpress.XtraEditors

    ''' <summary>List box (ListBox). With item templates, each item shows the text of its template fields.</summary>
    Public Class ListBoxControl
        Inherits ListBox
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property Templates As New ItemTemplateCollection
        Public Property ItemAutoHeight As Boolean
        Public Property AllowHtmlDraw As DefaultBoolean
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Private _sortOrder As SortOrder = SortOrder.None

        Public Sub New()
            IntegralHeight = False
            FormattingEnabled = True
            AddHandler Appearance.Changed, Sub() ApplyAppearance(Appearance, Me)
        End Sub

        Public Property SortOrder As SortOrder
            Get
                Return _sortOrder
            End Get
            Set(value As SortOrder)
                _sortOrder = value
                Sorted = (value <> SortOrder.None)
            End Set
        End Property

        Private _rereading As Boolean
        Private _listRead As Object() = {}

        ''' <summary>The items. A plain list bound as DataSource tells nothing of later changes, so it is read again here when it changed since it was last read.</summary>
        Public Shadows ReadOnly Property Items As ObjectCollection
            Get
                Dim list = TryCast(DataSource, Collections.IList)
                If list IsNot Nothing AndAlso Not TypeOf list Is IBindingList AndAlso DataManager IsNot Nothing AndAlso Not list.Cast(Of Object).SequenceEqual(_listRead) Then
                    _listRead = list.Cast(Of Object).ToArray()
                    _rereading = True
                    DataManager.Refresh()
                    _rereading = False
                End If
                Return MyBase.Items
            End Get
        End Property

        ''' <summary>Reads a plain bound list again (see Items) before repainting, as the screens call it after adding to that list.</summary>
        Public Overrides Sub Refresh()
            Dim lItems = Items
            MyBase.Refresh()
        End Sub

        ''' <summary>The selected value; in a list with no data source, the selected item itself.</summary>
        Public Shadows ReadOnly Property SelectedValue As Object
            Get
                Return If(DataSource Is Nothing, SelectedItem, MyBase.SelectedValue)
            End Get
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            If Not _rereading Then MyBase.OnSelectedIndexChanged(e)
        End Sub

        Protected Overrides Sub OnFormat(e As ListControlConvertEventArgs)
            MyBase.OnFormat(e)
            If Templates.Count = 0 OrElse e.ListItem Is Nothing Then Return
            Dim parts As New List(Of String)
            For Each el In Templates(0).Elements
                If Not el.TextVisible OrElse String.IsNullOrEmpty(el.FieldName) Then Continue For
                Dim v = FieldValue(e.ListItem, el.FieldName)
                If v IsNot Nothing Then parts.Add(Convert.ToString(v))
            Next
            If parts.Count > 0 Then e.Value = String.Join("   ", parts)
        End Sub

        Private Shared Function FieldValue(item As Object, field As String) As Object
            Dim row = TryCast(item, DataRowView)
            If row IsNot Nothing Then Return If(row.Row.Table.Columns.Contains(field), row(field), Nothing)
            Dim p = TypeDescriptor.GetProperties(item).Find(field, True)
            Return If(p Is Nothing, Nothing, p.GetValue(item))
        End Function

    End Class

    ''' <summary>List box with a check box per item.</summary>
    Public Class CheckedListBoxControl
        Inherits CheckedListBox

        Public ReadOnly Property Appearance As New AppearanceObject

        Public Sub New()
            CheckOnClick = True
            IntegralHeight = False
        End Sub

        Public Sub CheckAll()
            For i = 0 To Items.Count - 1
                SetItemChecked(i, True)
            Next
        End Sub

        Public Sub UnCheckAll()
            For i = 0 To Items.Count - 1
                SetItemChecked(i, False)
            Next
        End Sub
    End Class

    ''' <summary>Message box (MessageBox.Show).</summary>
    Public NotInheritable Class XtraMessageBox
        Private Sub New()
        End Sub


        Public Shared Function Show(text As String) As DialogResult
            Return MessageBox.Show(text)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String) As DialogResult
            Return MessageBox.Show(owner, text)
        End Function

        Public Shared Function Show(text As String, caption As String) As DialogResult
            Return MessageBox.Show(text, caption)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String) As DialogResult
            Return MessageBox.Show(owner, text, caption)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons) As DialogResult
            Return MessageBox.Show(text, caption, buttons)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons) As DialogResult
            Return MessageBox.Show(owner, text, caption, buttons)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(owner, text, caption, buttons, icon)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon, defaultButton)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
            Return MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)
        End Function

    End Class

    ''' <summary>Shows a control (a user control) in a dialog with the given buttons.</summary>
    Public NotInheritable Class XtraDialog
        Private Sub New()
        End Sub

        Public Shared Function Show(content As Control, caption As String) As DialogResult
            Return Show(Nothing, content, caption, MessageBoxButtons.OK)
        End Function

        Public Shared Function Show(content As Control, caption As String, buttons As MessageBoxButtons) As DialogResult
            Return Show(Nothing, content, caption, buttons)
        End Function

        Public Shared Function Show(owner As IWin32Window, content As Control, caption As String) As DialogResult
            Return Show(owner, content, caption, MessageBoxButtons.OK)
        End Function

        Public Shared Function Show(owner As IWin32Window, content As Control, caption As String, buttons As MessageBoxButtons) As DialogResult
            Return Show(owner, content, caption, buttons, MessageBoxIcon.None)
        End Function

        Public Shared Function Show(owner As IWin32Window, content As Control, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Dim results As DialogResult()
            Select Case buttons
                Case MessageBoxButtons.OKCancel : results = {DialogResult.OK, DialogResult.Cancel}
                Case MessageBoxButtons.YesNo : results = {DialogResult.Yes, DialogResult.No}
                Case MessageBoxButtons.YesNoCancel : results = {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
                Case MessageBoxButtons.RetryCancel : results = {DialogResult.Retry, DialogResult.Cancel}
                Case MessageBoxButtons.AbortRetryIgnore : results = {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore}
                Case Else : results = {DialogResult.OK}
            End Select
            Using f As New XtraForm With {.Text = caption, .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False, .MinimizeBox = False,
                                          .ShowInTaskbar = False, .StartPosition = If(owner Is Nothing, FormStartPosition.CenterScreen, FormStartPosition.CenterParent)}
                Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36, .Padding = New Padding(4)}
                For i = results.Length - 1 To 0 Step -1
                    Dim b As New Button With {.Text = results(i).ToString(), .DialogResult = results(i)}
                    bar.Controls.Add(b)
                    If i = 0 Then f.AcceptButton = b
                    If results(i) = DialogResult.Cancel OrElse results(i) = DialogResult.No Then f.CancelButton = b
                Next
                Dim size = content.Size
                content.Dock = DockStyle.Fill
                f.ClientSize = New Size(Math.Max(size.Width, 200), size.Height + bar.Height)
                f.Controls.Add(content)
                f.Controls.Add(bar)
                Dim r = If(owner Is Nothing, f.ShowDialog(), f.ShowDialog(owner))
                f.Controls.Remove(content)
                Return r
            End Using
        End Function
    End Class

    ''' <summary>Open-file dialog (OpenFileDialog) as a component.</summary>
    Public Class XtraOpenFileDialog
        Inherits Component

        ''' <summary>Where the dialog opens when StartPosition is Manual (kept).</summary>
        Public Property Location As Point

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property FileName As String = ""
        Public Property FileNames As String() = {}
        Public Property Filter As String = ""
        Public Property FilterIndex As Integer = 1
        Public Property InitialDirectory As String = ""
        Public Property Multiselect As Boolean
        Public Property Title As String = ""
        Public Property CheckFileExists As Boolean = True
        Public Property CheckPathExists As Boolean = True
        Public Property RestoreDirectory As Boolean
        Public Property DefaultExt As String = ""
        Public Property AddExtension As Boolean = True
        Public Property StartPosition As FormStartPosition

        Public Function ShowDialog() As DialogResult
            Return ShowDialog(Nothing)
        End Function

        Public Function ShowDialog(owner As IWin32Window) As DialogResult
            Using d As New OpenFileDialog With {.FileName = If(FileName, ""), .Filter = If(Filter, ""), .FilterIndex = FilterIndex, .InitialDirectory = InitialDirectory,
                                                .Multiselect = Multiselect, .Title = Title, .CheckFileExists = CheckFileExists, .CheckPathExists = CheckPathExists,
                                                .RestoreDirectory = RestoreDirectory, .DefaultExt = DefaultExt, .AddExtension = AddExtension}
                Dim r = If(owner Is Nothing, d.ShowDialog(), d.ShowDialog(owner))
                If r = DialogResult.OK Then
                    FileName = d.FileName : FileNames = d.FileNames : FilterIndex = d.FilterIndex
                End If
                Return r
            End Using
        End Function

        Public Sub Reset()
            FileName = "" : FileNames = {} : Filter = "" : InitialDirectory = "" : Title = "" : Multiselect = False
        End Sub
    End Class

    ''' <summary>Save-file dialog (SaveFileDialog) as a component.</summary>
    Public Class XtraSaveFileDialog
        Inherits Component

        ''' <summary>Where the dialog opens when StartPosition is Manual (kept).</summary>
        Public Property Location As Point

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property FileName As String = ""
        Public Property Filter As String = ""
        Public Property FilterIndex As Integer = 1
        Public Property InitialDirectory As String = ""
        Public Property Title As String = ""
        Public Property DefaultExt As String = ""
        Public Property AddExtension As Boolean = True
        Public Property OverwritePrompt As Boolean = True
        Public Property CheckPathExists As Boolean = True
        Public Property RestoreDirectory As Boolean
        Public Property StartPosition As FormStartPosition

        Public ReadOnly Property FileNames As String()
            Get
                Return {FileName}
            End Get
        End Property

        Public Function ShowDialog() As DialogResult
            Return ShowDialog(Nothing)
        End Function

        Public Function ShowDialog(owner As IWin32Window) As DialogResult
            Using d As New SaveFileDialog With {.FileName = If(FileName, ""), .Filter = If(Filter, ""), .FilterIndex = FilterIndex, .InitialDirectory = InitialDirectory,
                                                .Title = Title, .DefaultExt = DefaultExt, .AddExtension = AddExtension, .OverwritePrompt = OverwritePrompt,
                                                .CheckPathExists = CheckPathExists, .RestoreDirectory = RestoreDirectory}
                Dim r = If(owner Is Nothing, d.ShowDialog(), d.ShowDialog(owner))
                If r = DialogResult.OK Then FileName = d.FileName : FilterIndex = d.FilterIndex
                Return r
            End Using
        End Function

        Public Sub Reset()
            FileName = "" : Filter = "" : InitialDirectory = "" : Title = ""
        End Sub
    End Class

    ''' <summary>Folder dialog (FolderBrowserDialog) as a component; SelectedPaths holds the one chosen folder.</summary>
    Public Class XtraFolderBrowserDialog
        Inherits Component

        ''' <summary>Where the dialog opens when StartPosition is Manual (kept).</summary>
        Public Property Location As Point

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property SelectedPath As String = ""
        Public Property SelectedPaths As String() = {}
        Public Property Multiselect As Boolean
        Public Property RootFolder As Environment.SpecialFolder = Environment.SpecialFolder.Desktop
        Public Property ShowNewFolderButton As Boolean = True
        Public Property Title As String = ""
        Public Property Description As String = ""
        Public Property DialogStyle As DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle
        Public Property StartPosition As FormStartPosition

        Public Function ShowDialog() As DialogResult
            Return ShowDialog(Nothing)
        End Function

        Public Function ShowDialog(owner As IWin32Window) As DialogResult
            Using d As New FolderBrowserDialog With {.SelectedPath = If(SelectedPath, ""), .RootFolder = RootFolder, .ShowNewFolderButton = ShowNewFolderButton,
                                                     .Description = If(Title <> "", Title, Description)}
                Dim r = If(owner Is Nothing, d.ShowDialog(), d.ShowDialog(owner))
                If r = DialogResult.OK Then
                    SelectedPath = d.SelectedPath
                    SelectedPaths = {d.SelectedPath}
                End If
                Return r
            End Using
        End Function

        Public Sub Reset()
            SelectedPath = "" : SelectedPaths = {} : Title = "" : Description = "" : Multiselect = False
        End Sub
    End Class

    ''' <summary>Program-wide display settings; kept, with DefaultFont applied to forms that have no font of their own.</summary>
    Public NotInheritable Class WindowsFormsSettings
        Private Sub New()
        End Sub

        Public Shared Property DefaultFont As Font
        Public Shared Property AllowAutoScale As DefaultBoolean
        Public Shared Property AllowDpiScale As Boolean = True
        Public Shared Property AllowRoundedWindowCorners As DefaultBoolean
        Public Shared Property CompactUIMode As DefaultBoolean
        Public Shared Property TrackWindowsAccentColor As DefaultBoolean

        Public Shared Sub EnableFormSkins()
        End Sub

        Public Shared Sub EnableMdiFormSkins()
        End Sub

        Public Shared Sub ForceDirectXPaint()
        End Sub

        Public Shared Sub SetPerMonitorDpiAware()
        End Sub

    End Class

End Namespace

Namespace DevExpress.XtraEditors.TableLayout

    Public Enum TableDefinitionLengthType
        [Default] = 0
        Pixel = 1
        Star = 2
    End Enum

    Public Class TableDefinitionLength
        Public Property Value As Double
        Public Property Type As TableDefinitionLengthType
    End Class

    Public Class TableColumnDefinition
        Public ReadOnly Property Length As New TableDefinitionLength
    End Class

    Public Class TableRowDefinition
        Public ReadOnly Property Length As New TableDefinitionLength
        Public Property AutoHeight As Boolean
    End Class

    Public Class TemplatedItemImageOptions
        Public Property ImageAlignment As DevExpress.XtraEditors.TileItemContentAlignment
        Public Property ImageScaleMode As DevExpress.XtraEditors.TileItemImageScaleMode
        Public Property Image As Image
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property ImageSize As Size
    End Class

    ''' <summary>One field shown by an item template (FieldName, Text, ColumnIndex …); kept.</summary>
    Public Class TemplatedItemElement
        Public Property FieldName As String = ""
        Public Property Text As String = ""
        Public Property ColumnIndex As Integer
        Public Property RowIndex As Integer
        Public Property TextVisible As Boolean = True
        Public Property Visible As Boolean = True
        Public Property MaxLineCount As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property StretchHorizontal As Boolean
        Public Property StretchVertical As Boolean
        Public Property TextAlignment As DevExpress.XtraEditors.TileItemContentAlignment
        Public ReadOnly Property Appearance As New StateAppearances
        Public ReadOnly Property ImageOptions As New TemplatedItemImageOptions
    End Class

    Public Class TemplatedItemElementCollection
        Inherits Collection(Of TemplatedItemElement)

        Default Public Overloads ReadOnly Property Item(fieldName As String) As TemplatedItemElement
            Get
                Return Me.FirstOrDefault(Function(e) e.FieldName = fieldName OrElse e.Text = fieldName)
            End Get
        End Property

        Public Sub AddRange(items As TemplatedItemElement())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

    ''' <summary>Item template of a list box: columns, rows and elements (kept; the list box shows the element fields as text).</summary>
    Public Class ItemTemplateBase
        Public Property Name As String = ""
        Public ReadOnly Property Columns As New Collection(Of TableColumnDefinition)
        Public ReadOnly Property Rows As New Collection(Of TableRowDefinition)
        Public ReadOnly Property Elements As New TemplatedItemElementCollection
    End Class

    Public Class ItemTemplateCollection
        Inherits Collection(Of ItemTemplateBase)

        Default Public Overloads ReadOnly Property Item(name As String) As ItemTemplateBase
            Get
                Return Me.FirstOrDefault(Function(t) t.Name = name)
            End Get
        End Property

        Public Sub AddRange(items As ItemTemplateBase())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.CommonDialogs

    Public Enum FolderBrowserDialogStyle
        [Default] = 0
        Compact = 1
        Wide = 2
        XP = 3
        WinXP = 4
        ClassicDialog = 5
    End Enum

End Namespace

Namespace DevExpress.Utils.Extensions

    Public Module ControlExtensions
        ''' <summary>BeginInvoke when the control's window exists; otherwise nothing happens.</summary>
        <Extension>
        Public Sub BeginInvokeSafe(control As Control, method As [Delegate])
            If control IsNot Nothing AndAlso control.IsHandleCreated AndAlso Not control.IsDisposed Then control.BeginInvoke(method)
        End Sub

        <Extension>
        Public Sub BeginInvokeSafe(control As Control, method As Action)
            BeginInvokeSafe(control, DirectCast(method, [Delegate]))
        End Sub

    End Module

End Namespace
