' Stand-in for the DevExpress controls: data editors (BaseEdit and its kinds). Each is a plain Control holding the nearest
' Windows Forms control (TextBox, ComboBox, NumericUpDown, CheckBox, ProgressBar, PictureBox …); EditValue/Text follow what is typed.
Imports System.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    ''' <summary>Tooltips, error marks and appearance shared by the stand-in controls.</summary>
    Friend Module StubUi
        Private _toolTip As ToolTip
        Private _errors As ErrorProvider

        Sub SetToolTip(c As Control, text As String)
            If _toolTip Is Nothing Then _toolTip = New ToolTip
            _toolTip.SetToolTip(c, text)
        End Sub

        Sub SetError(c As Control, text As String)
            If _errors Is Nothing Then _errors = New ErrorProvider With {.BlinkStyle = ErrorBlinkStyle.NeverBlink}
            _errors.SetError(c, text)
        End Sub

        ''' <summary>Puts an appearance's font and colours (when set) on a control.</summary>
        Sub ApplyAppearance(a As AppearanceObject, c As Control)
            If a Is Nothing OrElse c Is Nothing Then Return
            If a.FontSet Then c.Font = a.Font
            If Not a.ForeColor.IsEmpty Then c.ForeColor = a.ForeColor
            If Not a.BackColor.IsEmpty AndAlso a.BackColor.A = 255 Then c.BackColor = a.BackColor
        End Sub

        Function ToContentAlignment(h As HorzAlignment, v As VertAlignment) As ContentAlignment
            Dim row = If(v = VertAlignment.Top, 0, If(v = VertAlignment.Bottom, 2, 1))
            Dim col = If(h = HorzAlignment.Center, 1, If(h = HorzAlignment.Far, 2, 0))
            Dim all = {ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight,
                       ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight,
                       ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight}
            Return all(row * 3 + col)
        End Function

        Function ToHorizontal(h As HorzAlignment) As HorizontalAlignment
            Return If(h = HorzAlignment.Center, HorizontalAlignment.Center, If(h = HorzAlignment.Far, HorizontalAlignment.Right, HorizontalAlignment.Left))
        End Function
    End Module

    ''' <summary>Base of the data editors: a Control holding one inner Windows Forms control that fills it.</summary>
    <DefaultEvent("EditValueChanged")>
    Public Class BaseEdit
        Inherits Control
        Implements ISupportInitialize

        Private _properties As RepositoryItem
        Private _inner As Control
        Private _editValue As Object
        Private _oldEditValue As Object
        Private _errorText As String = ""
        Private _toolTip As String = ""
        Private _superTip As SuperToolTip
        Protected Updating As Integer

        Public Event EditValueChanged As EventHandler
        Public Event EditValueChanging As ChangingEventHandler
        Public Event Modified As EventHandler

        Public Sub New()
            _properties = CreateRepositoryItem()
            _properties.OwnerEdit = Me
            AddHandler _properties.PropertiesChanged, AddressOf Properties_Changed
            _inner = CreateInnerControl()
            If _inner IsNot Nothing Then
                _inner.Dock = DockStyle.Fill
                Controls.Add(_inner)
                HookInner(_inner)
            End If
            SetStyle(ControlStyles.Selectable, False)
            Size = DefaultSize
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 20)
            End Get
        End Property

        ''' <summary>The settings object of this editor kind.</summary>
        Protected Overridable Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItem
        End Function

        ''' <summary>The Windows Forms control that shows and edits the value.</summary>
        Protected Overridable Function CreateInnerControl() As Control
            Return New TextBox
        End Function

        Protected ReadOnly Property InnerControl As Control
            Get
                Return _inner
            End Get
        End Property

        Public ReadOnly Property Properties As RepositoryItem
            Get
                Return _properties
            End Get
        End Property

        Private Sub Properties_Changed(sender As Object, e As EventArgs)
            If _inner IsNot Nothing Then ApplyProperties()
        End Sub

        ''' <summary>Uses a grid/bar repository item as this editor's Properties (see RepositoryItem.CreateInplaceEditor).</summary>
        Friend Sub AttachRepositoryItem(item As RepositoryItem)
            RemoveHandler _properties.PropertiesChanged, AddressOf Properties_Changed
            _properties = item
            AddHandler _properties.PropertiesChanged, AddressOf Properties_Changed
            IsInplace = True
            ApplyProperties()
        End Sub

        ''' <summary>True for an editor made by RepositoryItem.CreateInplaceEditor; its EditValue belongs to a cell or bar item.</summary>
        Public Property IsInplace As Boolean

        Private Sub HookInner(c As Control)
            AddHandler c.KeyDown, Sub(s, e)
                                      OnKeyDown(e)
                                      If Not e.Handled Then _properties.RaiseKeyDown(Me, e)
                                  End Sub
            AddHandler c.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler c.KeyPress, Sub(s, e)
                                       OnKeyPress(e)
                                       If Not e.Handled Then _properties.RaiseKeyPress(Me, e)
                                   End Sub
            AddHandler c.PreviewKeyDown, Sub(s, e) OnPreviewKeyDown(e)
            AddHandler c.Click, Sub(s, e)
                                    OnClick(e)
                                    _properties.RaiseClick(Me)
                                End Sub
            AddHandler c.DoubleClick, Sub(s, e)
                                          OnDoubleClick(e)
                                          _properties.RaiseDoubleClick(Me)
                                      End Sub
            AddHandler c.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler c.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler c.MouseMove, Sub(s, e) OnMouseMove(e)
            AddHandler c.MouseEnter, Sub(s, e) OnMouseEnter(e)
            AddHandler c.MouseLeave, Sub(s, e) OnMouseLeave(e)
            AddHandler c.MouseWheel, Sub(s, e) OnMouseWheel(e)
            AddHandler c.MouseClick, Sub(s, e) OnMouseClick(e)
            AddHandler c.MouseDoubleClick, Sub(s, e) OnMouseDoubleClick(e)
            AddHandler c.DragEnter, Sub(s, e) OnDragEnter(e)
            AddHandler c.DragOver, Sub(s, e) OnDragOver(e)
            AddHandler c.DragDrop, Sub(s, e) OnDragDrop(e)
            AddHandler c.DragLeave, Sub(s, e) OnDragLeave(e)
            AddHandler c.GotFocus, Sub(s, e) OnGotFocus(e)
            AddHandler c.LostFocus, Sub(s, e) OnLostFocus(e)
        End Sub

        ''' <summary>Applies the kept settings (read-only state, appearance, items …) to the inner control.</summary>
        Protected Overridable Sub ApplyProperties()
            ApplyAppearance(_properties.Appearance, _inner)
        End Sub

        ''' <summary>Shows the current EditValue in the inner control.</summary>
        Protected Overridable Sub ShowEditValue()
        End Sub

        Public Overridable Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                SetEditValueCore(value, True)
            End Set
        End Property

        ''' <summary>Stores a new value; False when an EditValueChanging handler cancelled it.</summary>
        Protected Function SetEditValueCore(value As Object, show As Boolean) As Boolean
            If Object.Equals(value, _editValue) Then
                If show Then ShowValueQuietly()
                Return True
            End If
            Dim e As New ChangingEventArgs(_editValue, value)
            RaiseEvent EditValueChanging(Me, e)
            If Not e.Cancel AndAlso Not _properties.RaiseEditValueChanging(Me, _editValue, value) Then e.Cancel = True
            If e.Cancel Then
                ShowValueQuietly()
                Return False
            End If
            _oldEditValue = _editValue
            _editValue = e.NewValue
            IsModified = True
            If show Then ShowValueQuietly()
            OnEditValueChanged()
            Return True
        End Function

        Protected Sub ShowValueQuietly()
            Updating += 1
            Try
                ShowEditValue()
            Finally
                Updating -= 1
            End Try
        End Sub

        Protected Overridable Sub OnEditValueChanged()
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            _properties.RaiseEditValueChanged(Me)
            RaiseEvent Modified(Me, EventArgs.Empty)
        End Sub

        Public Property IsModified As Boolean

        Public Overrides Property Text As String
            Get
                Return If(_inner Is Nothing, MyBase.Text, _inner.Text)
            End Get
            Set(value As String)
                If _inner Is Nothing Then MyBase.Text = value Else _inner.Text = value
            End Set
        End Property

        Public Overridable ReadOnly Property DisplayText As String
            Get
                Return Text
            End Get
        End Property

        Public Overridable ReadOnly Property EditorTypeName As String
            Get
                Return _properties.EditorTypeName
            End Get
        End Property

        Public Overrides Property AllowDrop As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
            Set(value As Boolean)
                MyBase.AllowDrop = value
                If _inner IsNot Nothing Then _inner.AllowDrop = value
            End Set
        End Property

        Public Overrides Property ContextMenuStrip As ContextMenuStrip
            Get
                Return MyBase.ContextMenuStrip
            End Get
            Set(value As ContextMenuStrip)
                MyBase.ContextMenuStrip = value
                If _inner IsNot Nothing Then _inner.ContextMenuStrip = value
            End Set
        End Property

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If _inner IsNot Nothing Then ApplyProperties()
            ' Mono sizes a multi-line text box to one line when its window is made inside a plain Control; lay out again.
            PerformLayout()
        End Sub

        Public Shadows Function Focus() As Boolean
            If _inner IsNot Nothing AndAlso _inner.CanFocus Then Return _inner.Focus()
            Return MyBase.Focus()
        End Function

        Public Shadows Sub [Select]()
            If _inner IsNot Nothing Then _inner.Select() Else MyBase.Select()
        End Sub

        Public Overrides ReadOnly Property Focused As Boolean
            Get
                Return MyBase.Focused OrElse (_inner IsNot Nothing AndAlso _inner.ContainsFocus)
            End Get
        End Property

        Public Property ErrorText As String
            Get
                Return _errorText
            End Get
            Set(value As String)
                _errorText = If(value, "")
                SetError(Me, _errorText)
            End Set
        End Property

        Public Property ErrorIconAlignment As ErrorIconAlignment

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = If(value, "")
                SetToolTip(If(_inner, Me), _toolTip)
            End Set
        End Property

        Public Property SuperTip As SuperToolTip
            Get
                Return _superTip
            End Get
            Set(value As SuperToolTip)
                _superTip = value
                If value IsNot Nothing AndAlso _toolTip = "" Then SetToolTip(If(_inner, Me), value.ToString())
            End Set
        End Property

        Public Property ShowToolTips As Boolean = True
        Public Property MenuManager As Object

        Public ReadOnly Property LookAndFeel As DevExpress.LookAndFeel.UserLookAndFeel
            Get
                Return _properties.LookAndFeel
            End Get
        End Property

        Public Property BorderStyle As BorderStyles
            Get
                Return _properties.BorderStyle
            End Get
            Set(value As BorderStyles)
                _properties.BorderStyle = value
            End Set
        End Property

        Public Sub Reset()
            EditValue = Nothing
        End Sub

        Public Sub RefreshEditValue()
            ShowValueQuietly()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>BeginInvoke when the window exists (also reachable without importing DevExpress.Utils.Extensions).</summary>
        Public Sub BeginInvokeSafe(method As Action)
            DevExpress.Utils.Extensions.BeginInvokeSafe(Me, method)
        End Sub

        Public Sub BeginInvokeSafe(method As [Delegate])
            DevExpress.Utils.Extensions.BeginInvokeSafe(Me, method)
        End Sub
    End Class

    ''' <summary>Single-line text box; EditValue is the typed text (or the value set by code, shown with DisplayFormat).</summary>
    Public Class TextEdit
        Inherits BaseEdit

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemTextEdit
        End Function

        Protected Overrides Function CreateInnerControl() As Control
            Dim tb As New TextBox With {.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
            AddHandler tb.TextChanged, AddressOf Inner_TextChanged
            Return tb
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemTextEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemTextEdit)
            End Get
        End Property

        Protected Overridable Sub Inner_TextChanged(sender As Object, e As EventArgs)
            OnTextChanged(e)
            If Updating = 0 Then SetEditValueCore(InnerControl.Text, False)
        End Sub

        Protected Overrides Sub ShowEditValue()
            Dim v = EditValue
            If v Is Nothing OrElse TypeOf v Is DBNull Then
                InnerControl.Text = ""
            ElseIf TypeOf v Is String Then
                InnerControl.Text = CStr(v)
            Else
                InnerControl.Text = Properties.GetDisplayText(v)
            End If
        End Sub

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim tb = TryCast(InnerControl, TextBox)
            If tb Is Nothing Then Return
            ' Only changed settings are set: Mono re-lays out a text box on some of these setters.
            If tb.ReadOnly <> Properties.ReadOnly Then tb.ReadOnly = Properties.ReadOnly
            Dim maxLength = If(Properties.MaxLength > 0, Properties.MaxLength, 32767)
            If tb.MaxLength <> maxLength Then tb.MaxLength = maxLength
            If tb.CharacterCasing <> Properties.CharacterCasing Then tb.CharacterCasing = Properties.CharacterCasing
            If tb.UseSystemPasswordChar <> Properties.UseSystemPasswordChar Then tb.UseSystemPasswordChar = Properties.UseSystemPasswordChar
            If Properties.PasswordChar <> ChrW(0) AndAlso tb.PasswordChar <> Properties.PasswordChar Then tb.PasswordChar = Properties.PasswordChar
            Dim align = ToHorizontal(Properties.Appearance.TextOptions.HAlignment)
            If tb.TextAlign <> align Then tb.TextAlign = align
            Dim border = If(Properties.BorderStyle = BorderStyles.NoBorder, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            If tb.BorderStyle <> border Then tb.BorderStyle = border
        End Sub

        Protected ReadOnly Property TextBox As TextBoxBase
            Get
                Return TryCast(InnerControl, TextBoxBase)
            End Get
        End Property

        Public Property SelectionStart As Integer
            Get
                If TextBox IsNot Nothing Then Return TextBox.SelectionStart
                Dim cb = TryCast(InnerControl, ComboBox)
                Return If(cb Is Nothing, 0, cb.SelectionStart)
            End Get
            Set(value As Integer)
                If TextBox IsNot Nothing Then TextBox.SelectionStart = value
                If TypeOf InnerControl Is ComboBox Then DirectCast(InnerControl, ComboBox).SelectionStart = value
            End Set
        End Property

        Public Property SelectionLength As Integer
            Get
                If TextBox IsNot Nothing Then Return TextBox.SelectionLength
                Dim cb = TryCast(InnerControl, ComboBox)
                Return If(cb Is Nothing, 0, cb.SelectionLength)
            End Get
            Set(value As Integer)
                If TextBox IsNot Nothing Then TextBox.SelectionLength = value
                If TypeOf InnerControl Is ComboBox Then DirectCast(InnerControl, ComboBox).SelectionLength = value
            End Set
        End Property

        Public Property SelectedText As String
            Get
                If TextBox IsNot Nothing Then Return TextBox.SelectedText
                Dim cb = TryCast(InnerControl, ComboBox)
                Return If(cb Is Nothing, "", cb.SelectedText)
            End Get
            Set(value As String)
                If TextBox IsNot Nothing Then TextBox.SelectedText = value
                If TypeOf InnerControl Is ComboBox Then DirectCast(InnerControl, ComboBox).SelectedText = value
            End Set
        End Property

        Public Sub SelectAll()
            If TextBox IsNot Nothing Then TextBox.SelectAll()
            If TypeOf InnerControl Is ComboBox Then DirectCast(InnerControl, ComboBox).SelectAll()
        End Sub

        Public Overloads Sub [Select](start As Integer, length As Integer)
            If TextBox IsNot Nothing Then TextBox.Select(start, length)
            If TypeOf InnerControl Is ComboBox Then DirectCast(InnerControl, ComboBox).Select(start, length)
        End Sub

        Public Sub DeselectAll()
            If TextBox IsNot Nothing Then TextBox.DeselectAll()
        End Sub

        Public Sub Copy()
            If TextBox IsNot Nothing Then TextBox.Copy()
        End Sub

        Public Sub Paste()
            If TextBox IsNot Nothing Then TextBox.Paste()
        End Sub

    End Class

    ''' <summary>Multi-line text box.</summary>
    Public Class MemoEdit
        Inherits TextEdit

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemMemoEdit
        End Function

        Protected Overrides Function CreateInnerControl() As Control
            Dim tb = DirectCast(MyBase.CreateInnerControl(), TextBox)
            tb.Multiline = True : tb.AutoSize = False : tb.AcceptsReturn = True : tb.ScrollBars = ScrollBars.Vertical : tb.WordWrap = True
            Return tb
        End Function

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 96)
            End Get
        End Property

        Public Shadows ReadOnly Property Properties As RepositoryItemMemoEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemMemoEdit)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim tb = DirectCast(InnerControl, TextBox)
            If tb.WordWrap <> Properties.WordWrap Then tb.WordWrap = Properties.WordWrap
            If tb.ScrollBars <> Properties.ScrollBars Then tb.ScrollBars = Properties.ScrollBars
            If tb.AcceptsTab <> Properties.AcceptsTab Then tb.AcceptsTab = Properties.AcceptsTab
            If tb.AcceptsReturn <> Properties.AcceptsReturn Then tb.AcceptsReturn = Properties.AcceptsReturn
        End Sub

        ''' <summary>Layout information (nothing to compute in the stand-in).</summary>
        Public Function GetViewInfo() As Object
            Return Nothing
        End Function

        ''' <summary>Height that shows all text lines at the current width.</summary>
        Public Function CalcAutoHeight() As Integer
            Dim tb = DirectCast(InnerControl, TextBox)
            Dim sz = TextRenderer.MeasureText(If(tb.Text = "", " ", tb.Text), tb.Font, New Size(Math.Max(1, tb.ClientSize.Width - 4), Integer.MaxValue), TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl)
            Return sz.Height + (Height - tb.ClientSize.Height) + 6
        End Function

        Public Property Lines As String()
            Get
                Return DirectCast(InnerControl, TextBox).Lines
            End Get
            Set(value As String())
                DirectCast(InnerControl, TextBox).Lines = value
            End Set
        End Property
    End Class

    ''' <summary>Text box with push buttons (Properties.Buttons) that raise ButtonClick/ButtonPressed.</summary>
    Public Class ButtonEdit
        Inherits TextEdit

        Private ReadOnly _buttonControls As New List(Of Button)

        Public Event ButtonClick As ButtonPressedEventHandler
        Public Event ButtonPressed As ButtonPressedEventHandler

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemButtonEdit
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemButtonEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemButtonEdit)
            End Get
        End Property

        ''' <summary>False for editors whose inner control has its own drop-down arrow.</summary>
        Protected Overridable Function ShowsButton(b As EditorButton) As Boolean
            Return b.Visible
        End Function

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            For Each c In _buttonControls
                Controls.Remove(c)
                c.Dispose()
            Next
            _buttonControls.Clear()
            Dim hideText = Properties.TextEditStyle = TextEditStyles.HideTextEditor
            For Each eb In Properties.Buttons
                If Not ShowsButton(eb) Then Continue For
                Dim b As New Button With {.Text = eb.DisplayText(), .Enabled = eb.Enabled, .Tag = eb, .TabStop = False,
                                          .Width = If(eb.Width > 0, eb.Width, Math.Max(22, TextRenderer.MeasureText(eb.DisplayText(), Font).Width + 10)),
                                          .Dock = If(hideText, DockStyle.Fill, If(eb.IsLeft, DockStyle.Left, DockStyle.Right))}
                If eb.ImageOptions.Image IsNot Nothing Then b.Image = eb.ImageOptions.Image
                If eb.ToolTip <> "" Then SetToolTip(b, eb.ToolTip)
                AddHandler b.MouseDown, Sub(s, e) OnEditorButtonPressed(DirectCast(DirectCast(s, Button).Tag, EditorButton))
                AddHandler b.Click, Sub(s, e) PerformClick(DirectCast(DirectCast(s, Button).Tag, EditorButton))
                _buttonControls.Add(b)
                Controls.Add(b)
            Next
            InnerControl.Visible = Not hideText OrElse _buttonControls.Count = 0
            InnerControl.BringToFront()
            If Properties.TextEditStyle = TextEditStyles.DisableTextEditor AndAlso TypeOf InnerControl Is TextBox Then DirectCast(InnerControl, TextBox).ReadOnly = True
        End Sub

        Private Sub OnEditorButtonPressed(b As EditorButton)
            Dim e As New ButtonPressedEventArgs(b)
            RaiseEvent ButtonPressed(Me, e)
            Properties.RaiseButtonPressed(Me, e)
        End Sub

        ''' <summary>Raises ButtonClick for the given button, as a user's click does.</summary>
        Public Sub PerformClick(b As EditorButton)
            If Properties.ReadOnly Then Return
            Dim e As New ButtonPressedEventArgs(b)
            RaiseEvent ButtonClick(Me, e)
            Properties.RaiseButtonClick(Me, e)
        End Sub
    End Class

    ''' <summary>Base of editors with a drop-down.</summary>
    Public Class PopupBaseEdit
        Inherits ButtonEdit

        Public Event CloseUp As CloseUpEventHandler
        Public Event Popup As EventHandler
        Public Event QueryPopUp As CancelEventHandler
        Public Event Closed As EventHandler

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemPopupBase
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemPopupBase
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemPopupBase)
            End Get
        End Property

        Protected Overrides Function ShowsButton(b As EditorButton) As Boolean
            Select Case b.Kind
                Case ButtonPredefines.Combo, ButtonPredefines.DropDown, ButtonPredefines.Down, ButtonPredefines.Drop
                    Return False
            End Select
            Return MyBase.ShowsButton(b)
        End Function

        Protected Function RaiseQueryPopUp() As Boolean
            Dim e As New CancelEventArgs
            RaiseEvent QueryPopUp(Me, e)
            Return Not e.Cancel AndAlso Properties.RaiseQueryPopUp(Me)
        End Function

        Protected Sub RaisePopup()
            RaiseEvent Popup(Me, EventArgs.Empty)
            Properties.RaisePopup(Me)
        End Sub

        Protected Sub RaiseCloseUp(e As CloseUpEventArgs)
            RaiseEvent CloseUp(Me, e)
            Properties.RaiseCloseUp(Me, e)
            RaiseEvent Closed(Me, EventArgs.Empty)
        End Sub

        Public Overridable Sub ShowPopup()
        End Sub

        Public Overridable Sub ClosePopup()
        End Sub

        Public Overridable ReadOnly Property IsPopupOpen As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    ''' <summary>Drop-down list (a ComboBox): Properties.Items, SelectedIndex, SelectedItem; EditValue is the chosen item or the typed text.</summary>
    Public Class ComboBoxEdit
        Inherits PopupBaseEdit

        Public Event SelectedIndexChanged As EventHandler
        Public Event SelectedValueChanged As EventHandler

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemComboBox
        End Function

        Protected Overrides Function CreateInnerControl() As Control
            Dim cb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown, .IntegralHeight = False}
            AddHandler cb.TextChanged, AddressOf Inner_TextChanged
            AddHandler cb.SelectedIndexChanged, AddressOf Inner_SelectedIndexChanged
            AddHandler cb.DropDown, Sub() RaisePopup()
            AddHandler cb.DropDownClosed, Sub() RaiseCloseUp(New CloseUpEventArgs(EditValue))
            Return cb
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemComboBox
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemComboBox)
            End Get
        End Property

        Private ReadOnly Property Combo As ComboBox
            Get
                Return DirectCast(InnerControl, ComboBox)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Updating += 1
            Try
                ' Only changed settings are set (Mono resets the text on some of these setters).
                Dim style = If(Properties.TextEditStyle = TextEditStyles.Standard, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
                If Combo.DropDownStyle <> style Then Combo.DropDownStyle = style
                Dim wanted As IEnumerable(Of Object) = Properties.Items
                If Properties.Sorted Then wanted = wanted.OrderBy(Function(o) Convert.ToString(o), StringComparer.CurrentCulture)
                If Not Combo.Items.Cast(Of Object)().SequenceEqual(wanted) Then
                    Combo.BeginUpdate()
                    Combo.Items.Clear()
                    Combo.Items.AddRange(wanted.ToArray())
                    Combo.EndUpdate()
                End If
                Dim rows = Math.Max(1, Math.Min(100, Properties.DropDownRows))
                If Combo.MaxDropDownItems <> rows Then Combo.MaxDropDownItems = rows
                ShowEditValue()
            Finally
                Updating -= 1
            End Try
        End Sub

        Protected Overrides Sub Inner_TextChanged(sender As Object, e As EventArgs)
            OnTextChanged(e)
            If Updating = 0 AndAlso Combo.SelectedIndex < 0 AndAlso Combo.DropDownStyle = ComboBoxStyle.DropDown Then SetEditValueCore(Combo.Text, False)
        End Sub

        Private Sub Inner_SelectedIndexChanged(sender As Object, e As EventArgs)
            If Updating > 0 Then Return
            If Properties.ReadOnly Then
                ShowValueQuietly()
                Return
            End If
            If Combo.SelectedIndex >= 0 Then SetEditValueCore(Combo.SelectedItem, False)
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            RaiseEvent SelectedValueChanged(Me, EventArgs.Empty)
            Properties.RaiseSelectedIndexChanged(Me)
        End Sub

        Protected Overrides Sub ShowEditValue()
            Dim v = EditValue
            Dim idx = -1
            If v IsNot Nothing Then
                idx = Combo.Items.IndexOf(v)
                If idx < 0 Then
                    Dim s = Convert.ToString(v)
                    For i = 0 To Combo.Items.Count - 1
                        If Convert.ToString(Combo.Items(i)) = s Then idx = i : Exit For
                    Next
                End If
            End If
            If idx >= 0 Then
                Combo.SelectedIndex = idx
            Else
                Combo.SelectedIndex = -1
                If Combo.DropDownStyle = ComboBoxStyle.DropDown Then Combo.Text = If(v Is Nothing OrElse TypeOf v Is DBNull, "", Properties.GetDisplayText(v))
            End If
        End Sub

        Public Overrides Property Text As String
            Get
                If Combo.SelectedIndex < 0 AndAlso Combo.DropDownStyle = ComboBoxStyle.DropDownList AndAlso EditValue IsNot Nothing Then Return Convert.ToString(EditValue)
                Return Combo.Text
            End Get
            Set(value As String)
                EditValue = value
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return Combo.SelectedIndex
            End Get
            Set(value As Integer)
                If value < 0 OrElse value >= Combo.Items.Count Then
                    Combo.SelectedIndex = -1
                    SetEditValueCore(Nothing, True)
                    RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                    Properties.RaiseSelectedIndexChanged(Me)
                Else
                    Combo.SelectedIndex = value
                End If
            End Set
        End Property

        Public Property SelectedItem As Object
            Get
                Return Combo.SelectedItem
            End Get
            Set(value As Object)
                Dim i = Combo.Items.IndexOf(value)
                If i >= 0 Then SelectedIndex = i Else EditValue = value
            End Set
        End Property

        Public Overrides Sub ShowPopup()
            If RaiseQueryPopUp() Then Combo.DroppedDown = True
        End Sub

        Public Overrides Sub ClosePopup()
            Combo.DroppedDown = False
        End Sub

        Public Overrides ReadOnly Property IsPopupOpen As Boolean
            Get
                Return Combo.DroppedDown
            End Get
        End Property
    End Class

    ''' <summary>Drop-down of check boxes: EditValue is the checked values joined with the separator ("a, b").</summary>
    Public Class CheckedComboBoxEdit
        Inherits PopupBaseEdit

        Private _dropDown As ToolStripDropDown

        Public Event ItemCheck As ItemCheckEventHandler

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemCheckedComboBoxEdit
        End Function

        Protected Overrides Function CreateInnerControl() As Control
            Dim tb As New TextBox With {.ReadOnly = True, .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle, .BackColor = SystemColors.Window}
            AddHandler tb.Click, Sub() ShowPopup()
            Return tb
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemCheckedComboBoxEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemCheckedComboBoxEdit)
            End Get
        End Property

        Protected Overrides Function ShowsButton(b As EditorButton) As Boolean
            Return b.Visible
        End Function

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            DirectCast(InnerControl, TextBox).ReadOnly = True
            ShowValueQuietly()
        End Sub

        Protected Overrides Sub Inner_TextChanged(sender As Object, e As EventArgs)
            OnTextChanged(e)
        End Sub

        Private Function CheckedText() As String
            Return String.Join(Properties.SeparatorChar & " ", Properties.Items.Where(Function(i) i.Checked).Select(Function(i) i.ToString()))
        End Function

        Private Function CheckedValueText() As String
            Return String.Join(Properties.SeparatorChar & " ", Properties.Items.Where(Function(i) i.Checked).Select(Function(i) Convert.ToString(If(i.Value, CObj(i.ToString())))))
        End Function

        Protected Overrides Sub ShowEditValue()
            InnerControl.Text = CheckedText()
        End Sub

        Public Overrides Property EditValue As Object
            Get
                Return MyBase.EditValue
            End Get
            Set(value As Object)
                SetEditValue(value)
            End Set
        End Property

        ''' <summary>Checks the items named in a separated string (or a list of values).</summary>
        Public Sub SetEditValue(value As Object)
            Dim wanted As New HashSet(Of String)
            If TypeOf value Is String Then
                For Each p In CStr(value).Split(Properties.SeparatorChar)
                    If p.Trim() <> "" Then wanted.Add(p.Trim())
                Next
            ElseIf TypeOf value Is IEnumerable Then
                For Each o In DirectCast(value, IEnumerable)
                    wanted.Add(Convert.ToString(o))
                Next
            End If
            For Each i In Properties.Items
                i.Checked = wanted.Contains(Convert.ToString(i.Value)) OrElse wanted.Contains(i.ToString())
            Next
            SetEditValueCore(If(value Is Nothing, Nothing, CheckedValueText()), True)
        End Sub

        Public Sub CheckAll()
            For Each i In Properties.Items
                i.Checked = True
            Next
            RefreshEditValue()
        End Sub

        Public Sub UnCheckAll()
            For Each i In Properties.Items
                i.Checked = False
            Next
            RefreshEditValue()
        End Sub

        Public Shadows Sub RefreshEditValue()
            SetEditValueCore(CheckedValueText(), True)
        End Sub

        Public Overrides Sub ShowPopup()
            If Not RaiseQueryPopUp() Then Return
            Dim list As New CheckedListBox With {.CheckOnClick = True, .BorderStyle = System.Windows.Forms.BorderStyle.None,
                                                 .Width = Math.Max(Width, 150), .Height = Math.Min(Properties.Items.Count + 1, Math.Max(Properties.DropDownRows, 7)) * 18 + 6}
            Dim offset = 0
            If Properties.SelectAllItemVisible Then
                list.Items.Add(Properties.SelectAllItemCaption, Properties.Items.Count > 0 AndAlso Properties.Items.All(Function(i) i.Checked))
                offset = 1
            End If
            For Each i In Properties.Items
                list.Items.Add(i, i.Checked)
            Next
            AddHandler list.ItemCheck, Sub(s, e)
                                           If offset = 1 AndAlso e.Index = 0 Then
                                               For k = 1 To list.Items.Count - 1
                                                   list.SetItemChecked(k, e.NewValue = CheckState.Checked)
                                               Next
                                               Return
                                           End If
                                           Dim item = Properties.Items(e.Index - offset)
                                           item.CheckState = e.NewValue
                                           Dim args As New ItemCheckEventArgs(e.Index - offset, e.NewValue, e.CurrentValue)
                                           RaiseEvent ItemCheck(Me, args)
                                           Properties.RaiseItemCheck(Me, args)
                                           RefreshEditValue()
                                       End Sub
            _dropDown = New ToolStripDropDown With {.Padding = Padding.Empty}
            _dropDown.Items.Add(New ToolStripControlHost(list) With {.AutoSize = False, .Size = list.Size, .Margin = Padding.Empty})
            AddHandler _dropDown.Closed, Sub() RaiseCloseUp(New CloseUpEventArgs(EditValue))
            RaisePopup()
            _dropDown.Show(Me, New Point(0, Height))
        End Sub

        Public Overrides Sub ClosePopup()
            If _dropDown IsNot Nothing Then _dropDown.Close()
        End Sub

        Public Overrides ReadOnly Property IsPopupOpen As Boolean
            Get
                Return _dropDown IsNot Nothing AndAlso _dropDown.Visible
            End Get
        End Property

        Protected Overrides Sub OnEditValueChanged()
            MyBase.OnEditValueChanged()
        End Sub

        Public Sub New()
            AddHandler MyBase.ButtonClick, Sub(s, e)
                                               Select Case e.Button.Kind
                                                   Case ButtonPredefines.Combo, ButtonPredefines.DropDown, ButtonPredefines.Down, ButtonPredefines.Drop
                                                       ShowPopup()
                                               End Select
                                           End Sub
        End Sub
    End Class

    ''' <summary>Number box (NumericUpDown): Value/EditValue is a Decimal; MinValue = MaxValue = 0 means no limits.</summary>
    Public Class SpinEdit
        Inherits ButtonEdit

        Public Event ValueChanged As EventHandler

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemSpinEdit
        End Function

        Protected Overrides Function CreateInnerControl() As Control
            Dim n As New NumericUpDown With {.Minimum = -1000000000000D, .Maximum = 1000000000000D, .DecimalPlaces = 2}
            AddHandler n.ValueChanged, AddressOf Inner_ValueChanged
            AddHandler n.TextChanged, Sub(s, e) OnTextChanged(e)
            Return n
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemSpinEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemSpinEdit)
            End Get
        End Property

        Private ReadOnly Property Spin As NumericUpDown
            Get
                Return DirectCast(InnerControl, NumericUpDown)
            End Get
        End Property

        Protected Overrides Function ShowsButton(b As EditorButton) As Boolean
            Return False
        End Function

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Updating += 1
            Try
                Dim p = Properties
                If p.MinValue = 0D AndAlso p.MaxValue = 0D Then
                    Spin.Minimum = -1000000000000D : Spin.Maximum = 1000000000000D
                Else
                    Spin.Minimum = Math.Min(p.MinValue, p.MaxValue) : Spin.Maximum = Math.Max(p.MinValue, p.MaxValue)
                End If
                Spin.Increment = If(p.Increment > 0, p.Increment, 1D)
                Spin.DecimalPlaces = p.DecimalPlaces()
                Spin.ReadOnly = p.ReadOnly
                Spin.InterceptArrowKeys = Not p.ReadOnly
                Spin.TextAlign = ToHorizontal(p.Appearance.TextOptions.HAlignment)
                ShowEditValue()
            Finally
                Updating -= 1
            End Try
        End Sub

        Private Sub Inner_ValueChanged(sender As Object, e As EventArgs)
            If Updating > 0 Then Return
            If Properties.ReadOnly Then
                ShowValueQuietly()
                Return
            End If
            SetEditValueCore(Spin.Value, False)
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ShowEditValue()
            Spin.Value = Math.Max(Spin.Minimum, Math.Min(Spin.Maximum, ToDecimal(EditValue)))
        End Sub

        Private Shared Function ToDecimal(v As Object) As Decimal
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return 0D
            Dim d As Decimal
            If TypeOf v Is String Then Return If(Decimal.TryParse(CStr(v), d), d, 0D)
            Try
                Return Convert.ToDecimal(v)
            Catch ex As Exception
                Return 0D
            End Try
        End Function

        Public Property Value As Decimal
            Get
                Return ToDecimal(EditValue)
            End Get
            Set(value As Decimal)
                EditValue = value
            End Set
        End Property

        Public Overrides Property EditValue As Object
            Get
                Dim v = MyBase.EditValue
                Return If(v Is Nothing, CObj(0D), v)
            End Get
            Set(value As Object)
                MyBase.EditValue = If(value Is Nothing OrElse TypeOf value Is DBNull, CObj(0D), CObj(ToDecimal(value)))
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return Spin.Text
            End Get
            Set(value As String)
                EditValue = value
            End Set
        End Property
    End Class

    ''' <summary>Time span box: a text box whose EditValue/TimeSpan is the typed time ("hh:mm:ss.fff").</summary>
    Public Class TimeSpanEdit
        Inherits TextEdit

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemTimeSpanEdit
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemTimeSpanEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemTimeSpanEdit)
            End Get
        End Property

        Protected Overrides Sub Inner_TextChanged(sender As Object, e As EventArgs)
            OnTextChanged(e)
            Dim t As TimeSpan
            If Updating = 0 AndAlso TimeSpan.TryParse(InnerControl.Text, t) Then SetEditValueCore(t, False)
        End Sub

        Protected Overrides Sub ShowEditValue()
            InnerControl.Text = If(TypeOf EditValue Is TimeSpan, DirectCast(EditValue, TimeSpan).ToString("hh\:mm\:ss\.fff"), Convert.ToString(EditValue))
        End Sub

        Public Property TimeSpan As TimeSpan
            Get
                Return If(TypeOf EditValue Is TimeSpan, DirectCast(EditValue, TimeSpan), TimeSpan.Zero)
            End Get
            Set(value As TimeSpan)
                EditValue = value
            End Set
        End Property
    End Class

    ''' <summary>Check box: Checked/CheckState; EditValue is ValueChecked/ValueUnchecked (True/False); Text is Properties.Caption.</summary>
    Public Class CheckEdit
        Inherits BaseEdit

        Public Event CheckedChanged As EventHandler
        Public Event CheckStateChanged As EventHandler

        Public Sub New()
            MyBase.EditValue = False
        End Sub

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemCheckEdit
        End Function

        Protected Overrides Function CreateInnerControl() As Control
            Dim cb As New CheckBox With {.AutoSize = False, .UseMnemonic = False}
            AddHandler cb.CheckStateChanged, AddressOf Inner_CheckStateChanged
            Return cb
        End Function

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(75, 20)
            End Get
        End Property

        Public Shadows ReadOnly Property Properties As RepositoryItemCheckEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemCheckEdit)
            End Get
        End Property

        Protected ReadOnly Property Box As CheckBox
            Get
                Return DirectCast(InnerControl, CheckBox)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Box.Text = Properties.Caption
            Box.AutoCheck = Not Properties.ReadOnly
            Box.ThreeState = Properties.AllowGrayed
            Box.TextAlign = ToContentAlignment(Properties.Appearance.TextOptions.HAlignment, VertAlignment.Center)
            If Properties.GlyphAlignment = HorzAlignment.Far Then Box.CheckAlign = ContentAlignment.MiddleRight
            If Properties.GlyphAlignment = HorzAlignment.Center AndAlso Properties.Caption = "" Then Box.CheckAlign = ContentAlignment.MiddleCenter
        End Sub

        Protected Overridable Sub Inner_CheckStateChanged(sender As Object, e As EventArgs)
            If Updating > 0 Then Return
            Dim v As Object = If(Box.CheckState = CheckState.Checked, Properties.ValueChecked, If(Box.CheckState = CheckState.Unchecked, Properties.ValueUnchecked, Properties.ValueGrayed))
            If SetEditValueCore(v, False) Then
                RaiseCheckChanged()
            End If
        End Sub

        Protected Overridable Sub RaiseCheckChanged()
            RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            RaiseEvent CheckStateChanged(Me, EventArgs.Empty)
            Properties.RaiseCheckedChanged(Me)
        End Sub

        Protected Overrides Sub ShowEditValue()
            Box.CheckState = StateOf(EditValue)
        End Sub

        Private Function StateOf(v As Object) As CheckState
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return If(Properties.AllowGrayed, CheckState.Indeterminate, CheckState.Unchecked)
            If Object.Equals(v, Properties.ValueChecked) Then Return CheckState.Checked
            If Object.Equals(v, Properties.ValueUnchecked) Then Return CheckState.Unchecked
            If TypeOf v Is Boolean Then Return If(CBool(v), CheckState.Checked, CheckState.Unchecked)
            If Properties.ValueGrayed IsNot Nothing AndAlso Object.Equals(v, Properties.ValueGrayed) Then Return CheckState.Indeterminate
            Try
                Return If(Convert.ToBoolean(v), CheckState.Checked, CheckState.Unchecked)
            Catch ex As Exception
                Return CheckState.Unchecked
            End Try
        End Function

        Public Overrides Property EditValue As Object
            Get
                Return MyBase.EditValue
            End Get
            Set(value As Object)
                Dim before = CheckState
                MyBase.EditValue = value
                If CheckState <> before Then RaiseCheckChanged()
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return Box.CheckState = CheckState.Checked
            End Get
            Set(value As Boolean)
                CheckState = If(value, CheckState.Checked, CheckState.Unchecked)
            End Set
        End Property

        Public Property CheckState As CheckState
            Get
                Return Box.CheckState
            End Get
            Set(value As CheckState)
                EditValue = If(value = CheckState.Checked, Properties.ValueChecked, If(value = CheckState.Unchecked, Properties.ValueUnchecked, Properties.ValueGrayed))
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return Properties.Caption
            End Get
            Set(value As String)
                Properties.Caption = value
            End Set
        End Property
    End Class

    ''' <summary>On/off switch (a check box showing OnText/OffText): IsOn, Toggled.</summary>
    Public Class ToggleSwitch
        Inherits CheckEdit

        Public Event Toggled As EventHandler

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemToggleSwitch
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemToggleSwitch
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemToggleSwitch)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            ShowText()
        End Sub

        Private Sub ShowText()
            If Properties.ShowText Then Box.Text = If(Box.Checked, Properties.OnText, Properties.OffText)
        End Sub

        Protected Overrides Sub RaiseCheckChanged()
            ShowText()
            MyBase.RaiseCheckChanged()
            RaiseEvent Toggled(Me, EventArgs.Empty)
            Properties.RaiseToggled(Me)
        End Sub

        Public Property IsOn As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property

        Public Sub Toggle()
            IsOn = Not IsOn
        End Sub
    End Class

    ''' <summary>Group of radio buttons made from Properties.Items; EditValue is the chosen item's Value.</summary>
    Public Class RadioGroup
        Inherits BaseEdit

        Private _selectedIndex As Integer = -1
        Private ReadOnly _buttons As New List(Of RadioButton)

        Public Event SelectedIndexChanged As EventHandler

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemRadioGroup
        End Function

        Protected Overrides Function CreateInnerControl() As Control
            Dim p As New Panel
            AddHandler p.Resize, Sub() LayoutButtons()
            Return p
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemRadioGroup
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemRadioGroup)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            If _buttons.Count <> Properties.Items.Count OrElse Enumerable.Range(0, _buttons.Count).Any(Function(i) _buttons(i).Text <> Properties.Items(i).Description) Then
                For Each b In _buttons
                    InnerControl.Controls.Remove(b)
                    b.Dispose()
                Next
                _buttons.Clear()
                For i = 0 To Properties.Items.Count - 1
                    Dim idx = i
                    Dim rb As New RadioButton With {.Text = Properties.Items(i).Description, .AutoSize = False, .Enabled = Properties.Items(i).Enabled}
                    AddHandler rb.CheckedChanged, Sub(s, e)
                                                      If Updating = 0 AndAlso DirectCast(s, RadioButton).Checked Then SelectedIndex = idx
                                                  End Sub
                    _buttons.Add(rb)
                    InnerControl.Controls.Add(rb)
                Next
                LayoutButtons()
            End If
            For Each b In _buttons
                b.AutoCheck = Not Properties.ReadOnly
            Next
            ShowValueQuietly()
        End Sub

        Private Sub LayoutButtons()
            If _buttons Is Nothing OrElse _buttons.Count = 0 Then Return
            Dim cols = If(Properties.Columns > 0, Properties.Columns, _buttons.Count)
            Dim rows = CInt(Math.Ceiling(_buttons.Count / cols))
            Dim w = Math.Max(1, InnerControl.ClientSize.Width \ cols)
            Dim h = Math.Max(1, InnerControl.ClientSize.Height \ rows)
            For i = 0 To _buttons.Count - 1
                _buttons(i).Bounds = New Rectangle((i Mod cols) * w + 2, (i \ cols) * h, w - 2, Math.Min(h, 24))
            Next
        End Sub

        Protected Overrides Sub ShowEditValue()
            _selectedIndex = Properties.Items.GetItemIndexByValue(EditValue)
            For i = 0 To _buttons.Count - 1
                _buttons(i).Checked = (i = _selectedIndex)
            Next
        End Sub

        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get
            Set(value As Integer)
                If value = _selectedIndex Then Return
                Dim v = If(value >= 0 AndAlso value < Properties.Items.Count, Properties.Items(value).Value, Nothing)
                _selectedIndex = value
                If Not SetEditValueCore(v, True) Then Return
                Updating += 1
                For i = 0 To _buttons.Count - 1
                    _buttons(i).Checked = (i = value)
                Next
                Updating -= 1
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                Properties.RaiseSelectedIndexChanged(Me)
            End Set
        End Property

        Public Overrides Property EditValue As Object
            Get
                Return MyBase.EditValue
            End Get
            Set(value As Object)
                Dim before = _selectedIndex
                MyBase.EditValue = value
                If _selectedIndex <> before Then
                    RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                    Properties.RaiseSelectedIndexChanged(Me)
                End If
            End Set
        End Property
    End Class

    ''' <summary>Progress bar: Position (EditValue) between Properties.Minimum and Maximum.</summary>
    Public Class ProgressBarControl
        Inherits BaseEdit

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemProgressBar
        End Function

        Protected Overrides Function CreateInnerControl() As Control
            Return New TitledProgressBar
        End Function

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 18)
            End Get
        End Property

        Public Shadows ReadOnly Property Properties As RepositoryItemProgressBar
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemProgressBar)
            End Get
        End Property

        Private ReadOnly Property Bar As ProgressBar
            Get
                Return DirectCast(InnerControl, ProgressBar)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim min = Math.Min(Properties.Minimum, Properties.Maximum)
            Dim max = Math.Max(Properties.Minimum, Properties.Maximum)
            Bar.Minimum = 0 : Bar.Maximum = Math.Max(max, 0) : Bar.Minimum = min
            Bar.Step = Properties.Step
            ShowValueQuietly()
        End Sub

        Protected Overrides Sub ShowEditValue()
            Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, Position))
            Dim t = DirectCast(Bar, TitledProgressBar)
            If Not Properties.ShowTitle Then
                t.Title = ""
            ElseIf Properties.PercentView Then
                t.Title = If(Bar.Maximum > Bar.Minimum, CInt(100L * (Bar.Value - Bar.Minimum) \ (Bar.Maximum - Bar.Minimum)), 0) & "%"
            Else
                t.Title = Bar.Value.ToString()
            End If
        End Sub

        Public Property Position As Integer
            Get
                Dim v = EditValue
                If v Is Nothing OrElse TypeOf v Is DBNull Then Return Properties.Minimum
                Try
                    Return Convert.ToInt32(v)
                Catch ex As Exception
                    Return Properties.Minimum
                End Try
            End Get
            Set(value As Integer)
                EditValue = Math.Max(Math.Min(Properties.Minimum, Properties.Maximum), Math.Min(Math.Max(Properties.Minimum, Properties.Maximum), value))
            End Set
        End Property

        Public Sub Increment(value As Integer)
            Position += value
        End Sub

        ''' <summary>Same as Position.</summary>
        Public Property Value As Integer
            Get
                Return Position
            End Get
            Set(value As Integer)
                Position = value
            End Set
        End Property

        Public Sub PerformStep()
            Position += Properties.Step
        End Sub

    End Class

    ''' <summary>Moving (marquee) progress bar.</summary>
    Public Class MarqueeProgressBarControl
        Inherits BaseEdit

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemMarqueeProgressBar
        End Function

        Protected Overrides Function CreateInnerControl() As Control
            Return New TitledProgressBar With {.Style = ProgressBarStyle.Marquee, .MarqueeAnimationSpeed = 100}
        End Function

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 18)
            End Get
        End Property

        Public Shadows ReadOnly Property Properties As RepositoryItemMarqueeProgressBar
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemMarqueeProgressBar)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim b = DirectCast(InnerControl, ProgressBar)
            b.MarqueeAnimationSpeed = If(Properties.Stopped, 0, Math.Max(1, Properties.MarqueeAnimationSpeed))
            DirectCast(b, TitledProgressBar).Title = If(Properties.ShowTitle, MyBase.Text, "")
        End Sub

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                DirectCast(InnerControl, TitledProgressBar).Title = If(Properties.ShowTitle, value, "")
            End Set
        End Property
    End Class

    ''' <summary>Progress bar that writes its title (percent or text) over the bar.</summary>
    Friend Class TitledProgressBar
        Inherits ProgressBar

        Private _title As String = ""

        Public Property Title As String
            Get
                Return _title
            End Get
            Set(value As String)
                If _title = value Then Return
                _title = If(value, "")
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _title <> "" Then TextRenderer.DrawText(e.Graphics, _title, Font, ClientRectangle, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Sub
    End Class

    ''' <summary>Picture box: Image/EditValue (an Image or image bytes).</summary>
    Public Class PictureEdit
        Inherits BaseEdit

        Public Event ImageChanged As EventHandler

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemPictureEdit
        End Function

        Protected Overrides Function CreateInnerControl() As Control
            Return New PictureBox With {.SizeMode = PictureBoxSizeMode.Normal}
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemPictureEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemPictureEdit)
            End Get
        End Property

        Private ReadOnly Property Box As PictureBox
            Get
                Return DirectCast(InnerControl, PictureBox)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Select Case Properties.SizeMode
                Case PictureSizeMode.Stretch, PictureSizeMode.StretchHorizontal, PictureSizeMode.StretchVertical : Box.SizeMode = PictureBoxSizeMode.StretchImage
                Case PictureSizeMode.Zoom, PictureSizeMode.Squeeze : Box.SizeMode = PictureBoxSizeMode.Zoom
                Case Else : Box.SizeMode = If(Properties.PictureAlignment = ContentAlignment.MiddleCenter, PictureBoxSizeMode.CenterImage, PictureBoxSizeMode.Normal)
            End Select
        End Sub

        Protected Overrides Sub ShowEditValue()
            Box.Image = ToImage(EditValue)
        End Sub

        Private Shared Function ToImage(v As Object) As Image
            If TypeOf v Is Image Then Return DirectCast(v, Image)
            Dim bytes = TryCast(v, Byte())
            If bytes IsNot Nothing AndAlso bytes.Length > 0 Then
                Try
                    Return Image.FromStream(New IO.MemoryStream(bytes))
                Catch ex As ArgumentException
                End Try
            End If
            Return Nothing
        End Function

        Protected Overrides Sub OnEditValueChanged()
            MyBase.OnEditValueChanged()
            RaiseEvent ImageChanged(Me, EventArgs.Empty)
        End Sub

        Public Property Image As Image
            Get
                Return Box.Image
            End Get
            Set(value As Image)
                EditValue = value
            End Set
        End Property

    End Class

End Namespace
