<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmRemixDef
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
    components = New ComponentModel.Container()
    Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmRemixDef))
    DiagramControl1 = New DevExpress.XtraDiagram.DiagramControl()
    PanAndZoomDockPanel1 = New DevExpress.XtraDiagram.Docking.PanAndZoomDockPanel()
    chkEditSourceChannels = New DevExpress.XtraEditors.CheckedComboBoxEdit()
    lblSourceType = New DevExpress.XtraEditors.LabelControl()
    btnSave = New DevExpress.XtraEditors.SimpleButton()
    LabelControl1 = New DevExpress.XtraEditors.LabelControl()
    chkEditOutputChannels = New DevExpress.XtraEditors.CheckedComboBoxEdit()
    btnClear = New DevExpress.XtraEditors.SimpleButton()
    chkbtnCreateLink = New DevExpress.XtraEditors.CheckButton()
    chbtnSelect = New DevExpress.XtraEditors.CheckButton()
    btnCancel = New DevExpress.XtraEditors.SimpleButton()
    LabelControl2 = New DevExpress.XtraEditors.LabelControl()
    LabelControl3 = New DevExpress.XtraEditors.LabelControl()
    DiagramDataBindingController1 = New DevExpress.XtraDiagram.DiagramDataBindingController(components)
    cboInputLayout = New DevExpress.XtraEditors.ComboBoxEdit()
    cboOutputLayout = New DevExpress.XtraEditors.ComboBoxEdit()
    DockManager1 = New DevExpress.XtraBars.Docking.DockManager(components)
    txtFFmpegFilter = New DevExpress.XtraEditors.TextEdit()
    LabelControl4 = New DevExpress.XtraEditors.LabelControl()
    btnRefreshFilter = New DevExpress.XtraEditors.SimpleButton()
    btnRestoreSavedRemix = New DevExpress.XtraEditors.SimpleButton()
    LabelControl5 = New DevExpress.XtraEditors.LabelControl()
    txtChannelMappingName = New DevExpress.XtraEditors.TextEdit()
    CType(DiagramControl1, ComponentModel.ISupportInitialize).BeginInit()
    CType(chkEditSourceChannels.Properties, ComponentModel.ISupportInitialize).BeginInit()
    CType(chkEditOutputChannels.Properties, ComponentModel.ISupportInitialize).BeginInit()
    CType(DiagramDataBindingController1, ComponentModel.ISupportInitialize).BeginInit()
    CType(DiagramDataBindingController1.TemplateDiagram, ComponentModel.ISupportInitialize).BeginInit()
    CType(cboInputLayout.Properties, ComponentModel.ISupportInitialize).BeginInit()
    CType(cboOutputLayout.Properties, ComponentModel.ISupportInitialize).BeginInit()
    CType(DockManager1, ComponentModel.ISupportInitialize).BeginInit()
    CType(txtFFmpegFilter.Properties, ComponentModel.ISupportInitialize).BeginInit()
    CType(txtChannelMappingName.Properties, ComponentModel.ISupportInitialize).BeginInit()
    SuspendLayout()
    ' 
    ' DiagramControl1
    ' 
    DiagramControl1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
    DiagramControl1.BackgroundImageLayout = ImageLayout.Center
    DiagramControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
    DiagramControl1.Location = New Point(2, 75)
    DiagramControl1.Margin = New Padding(4, 4, 4, 4)
    DiagramControl1.Name = "DiagramControl1"
    DiagramControl1.OptionsBehavior.AllowEmptySelection = False
    DiagramControl1.OptionsBehavior.ConnectorsSeparationMode = CType(1, DevExpress.Diagram.Core.DiagramConnectorsSeparationMode)
    DiagramControl1.OptionsBehavior.ScrollMode = DevExpress.Diagram.Core.DiagramScrollMode.Page
    DiagramControl1.OptionsBehavior.SelectedStencils = New DevExpress.Diagram.Core.StencilCollection(New String() {"BasicShapes", "BasicFlowchartShapes"})
    DiagramControl1.OptionsProtection.AllowResizeItems = False
    DiagramControl1.OptionsProtection.AllowRotateItems = False
    DiagramControl1.OptionsView.AllowShapeShadows = True
    DiagramControl1.OptionsView.CanvasSizeMode = DevExpress.Diagram.Core.CanvasSizeMode.Fill
    DiagramControl1.OptionsView.PageMargin = New Padding(12)
    DiagramControl1.OptionsView.PageSize = New SizeF(1123F, 794F)
    DiagramControl1.OptionsView.PaperKind = Drawing.Printing.PaperKind.A4
    DiagramControl1.OptionsView.ShowGrid = False
    DiagramControl1.OptionsView.ShowPanAndZoomPanel = True
    DiagramControl1.OptionsView.ShowRulers = False
    DiagramControl1.PanAndZoom = PanAndZoomDockPanel1
    DiagramControl1.Size = New Size(1172, 768)
    DiagramControl1.TabIndex = 0
    DiagramControl1.Text = "DiagramControl1"
    DiagramControl1.UseDirectXPaint = DevExpress.Utils.DefaultBoolean.[True]
    ' 
    ' PanAndZoomDockPanel1
    ' 
    PanAndZoomDockPanel1.Dock = DevExpress.XtraBars.Docking.DockingStyle.Right
    PanAndZoomDockPanel1.FloatSize = New Size(300, 200)
    PanAndZoomDockPanel1.ID = New Guid("86130e2f-0aaa-4ff2-a1aa-8cc2c42ddea1")
    PanAndZoomDockPanel1.Location = New Point(1183, 0)
    PanAndZoomDockPanel1.Margin = New Padding(4, 4, 4, 4)
    PanAndZoomDockPanel1.Name = "PanAndZoomDockPanel1"
    PanAndZoomDockPanel1.Options.AllowFloating = False
    PanAndZoomDockPanel1.Options.ShowAutoHideButton = False
    PanAndZoomDockPanel1.Options.ShowMaximizeButton = False
    PanAndZoomDockPanel1.OriginalSize = New Size(300, 200)
    PanAndZoomDockPanel1.Size = New Size(375, 932)
    ' 
    ' chkEditSourceChannels
    ' 
    chkEditSourceChannels.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    chkEditSourceChannels.EditValue = ""
    chkEditSourceChannels.Location = New Point(331, 908)
    chkEditSourceChannels.Margin = New Padding(4, 4, 4, 4)
    chkEditSourceChannels.Name = "chkEditSourceChannels"
    chkEditSourceChannels.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    chkEditSourceChannels.Properties.SelectAllItemVisible = False
    chkEditSourceChannels.Size = New Size(189, 26)
    chkEditSourceChannels.TabIndex = 63
    chkEditSourceChannels.Visible = False
    ' 
    ' lblSourceType
    ' 
    lblSourceType.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
    lblSourceType.Location = New Point(15, 15)
    lblSourceType.Margin = New Padding(4, 4, 4, 4)
    lblSourceType.Name = "lblSourceType"
    lblSourceType.Size = New Size(136, 16)
    lblSourceType.TabIndex = 64
    lblSourceType.Text = "Source Channel Layout:"
    ' 
    ' btnSave
    ' 
    btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
    btnSave.Location = New Point(968, 890)
    btnSave.Margin = New Padding(4, 4, 4, 4)
    btnSave.Name = "btnSave"
    btnSave.Size = New Size(100, 29)
    btnSave.TabIndex = 65
    btnSave.Text = "Save"
    ' 
    ' LabelControl1
    ' 
    LabelControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
    LabelControl1.Location = New Point(382, 15)
    LabelControl1.Margin = New Padding(4, 4, 4, 4)
    LabelControl1.Name = "LabelControl1"
    LabelControl1.Size = New Size(84, 16)
    LabelControl1.TabIndex = 66
    LabelControl1.Text = "Output Layout:"
    ' 
    ' chkEditOutputChannels
    ' 
    chkEditOutputChannels.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    chkEditOutputChannels.EditValue = ""
    chkEditOutputChannels.Location = New Point(528, 908)
    chkEditOutputChannels.Margin = New Padding(4, 4, 4, 4)
    chkEditOutputChannels.Name = "chkEditOutputChannels"
    chkEditOutputChannels.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    chkEditOutputChannels.Properties.SelectAllItemVisible = False
    chkEditOutputChannels.Size = New Size(189, 26)
    chkEditOutputChannels.TabIndex = 67
    chkEditOutputChannels.Visible = False
    ' 
    ' btnClear
    ' 
    btnClear.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    btnClear.Location = New Point(235, 904)
    btnClear.Margin = New Padding(4, 4, 4, 4)
    btnClear.Name = "btnClear"
    btnClear.Size = New Size(89, 29)
    btnClear.TabIndex = 68
    btnClear.Text = "Clear"
    btnClear.Visible = False
    ' 
    ' chkbtnCreateLink
    ' 
    chkbtnCreateLink.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    chkbtnCreateLink.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
    chkbtnCreateLink.Location = New Point(20, 904)
    chkbtnCreateLink.Margin = New Padding(4, 4, 4, 4)
    chkbtnCreateLink.Name = "chkbtnCreateLink"
    chkbtnCreateLink.Size = New Size(100, 29)
    chkbtnCreateLink.TabIndex = 69
    chkbtnCreateLink.Text = "Draw Link"
    chkbtnCreateLink.Visible = False
    ' 
    ' chbtnSelect
    ' 
    chbtnSelect.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    chbtnSelect.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
    chbtnSelect.Location = New Point(128, 904)
    chbtnSelect.Margin = New Padding(4, 4, 4, 4)
    chbtnSelect.Name = "chbtnSelect"
    chbtnSelect.Size = New Size(100, 29)
    chbtnSelect.TabIndex = 70
    chbtnSelect.Text = "Select"
    chbtnSelect.Visible = False
    ' 
    ' btnCancel
    ' 
    btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
    btnCancel.Location = New Point(1075, 890)
    btnCancel.Margin = New Padding(4, 4, 4, 4)
    btnCancel.Name = "btnCancel"
    btnCancel.Size = New Size(100, 29)
    btnCancel.TabIndex = 71
    btnCancel.Text = "Cancel"
    ' 
    ' LabelControl2
    ' 
    LabelControl2.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
    LabelControl2.Location = New Point(511, 51)
    LabelControl2.Margin = New Padding(4, 4, 4, 4)
    LabelControl2.Name = "LabelControl2"
    LabelControl2.Size = New Size(382, 16)
    LabelControl2.TabIndex = 72
    LabelControl2.Text = "Click on an object and hit the <DEL> key to remove a mapping line"
    ' 
    ' LabelControl3
    ' 
    LabelControl3.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
    LabelControl3.Location = New Point(15, 51)
    LabelControl3.Margin = New Padding(4, 4, 4, 4)
    LabelControl3.Name = "LabelControl3"
    LabelControl3.Size = New Size(419, 16)
    LabelControl3.TabIndex = 73
    LabelControl3.Text = "Mouse Down on an Input Channel && drag mapping line to Output Channel"
    ' 
    ' DiagramDataBindingController1
    ' 
    ' 
    ' 
    DiagramDataBindingController1.ConnectorsSource = Nothing
    DiagramDataBindingController1.Diagram = DiagramControl1
    ' 
    ' 
    ' 
    DiagramDataBindingController1.TemplateDiagram.Location = New Point(0, 0)
    DiagramDataBindingController1.TemplateDiagram.Name = ""
    DiagramDataBindingController1.TemplateDiagram.OptionsBehavior.SelectedStencils = New DevExpress.Diagram.Core.StencilCollection(New String() {"TemplateDesigner"})
    DiagramDataBindingController1.TemplateDiagram.OptionsView.CanvasSizeMode = DevExpress.Diagram.Core.CanvasSizeMode.Fill
    DiagramDataBindingController1.TemplateDiagram.OptionsView.PaperKind = Drawing.Printing.PaperKind.Letter
    DiagramDataBindingController1.TemplateDiagram.OptionsView.ShowPageBreaks = False
    DiagramDataBindingController1.TemplateDiagram.TabIndex = 0
    ' 
    ' cboInputLayout
    ' 
    cboInputLayout.Location = New Point(166, 11)
    cboInputLayout.Margin = New Padding(4, 4, 4, 4)
    cboInputLayout.Name = "cboInputLayout"
    cboInputLayout.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    cboInputLayout.Properties.Items.AddRange(New Object() {"Overwrite Source Files", "Remix Folder (under Source)", "User Defined Folder"})
    cboInputLayout.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
    cboInputLayout.Size = New Size(178, 26)
    cboInputLayout.TabIndex = 0
    ' 
    ' cboOutputLayout
    ' 
    cboOutputLayout.Location = New Point(482, 11)
    cboOutputLayout.Margin = New Padding(4, 4, 4, 4)
    cboOutputLayout.Name = "cboOutputLayout"
    cboOutputLayout.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    cboOutputLayout.Properties.Items.AddRange(New Object() {"Overwrite Source Files", "Remix Folder (under Source)", "User Defined Folder"})
    cboOutputLayout.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
    cboOutputLayout.Size = New Size(178, 26)
    cboOutputLayout.TabIndex = 75
    ' 
    ' DockManager1
    ' 
    DockManager1.Form = Me
    DockManager1.RootPanels.AddRange(New DevExpress.XtraBars.Docking.DockPanel() {PanAndZoomDockPanel1})
    DockManager1.Style = CType(1, DevExpress.XtraBars.Docking2010.Views.DockingViewStyle)
    DockManager1.TopZIndexControls.AddRange(New String() {"DevExpress.XtraBars.BarDockControl", "DevExpress.XtraBars.StandaloneBarDockControl", "MenuStrip", "StatusStrip", "StatusBar", "DevExpress.XtraBars.Ribbon.RibbonStatusBar", "DevExpress.XtraBars.Ribbon.RibbonControl", "DevExpress.XtraBars.Navigation.OfficeNavigationBar", "DevExpress.XtraBars.Navigation.TileNavPane", "DevExpress.XtraBars.TabFormControl", "DevExpress.XtraBars.FluentDesignSystem.FluentDesignFormControl", "DevExpress.XtraBars.ToolbarForm.ToolbarFormControl"})
    ' 
    ' txtFFmpegFilter
    ' 
    txtFFmpegFilter.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
    txtFFmpegFilter.Location = New Point(122, 852)
    txtFFmpegFilter.Margin = New Padding(4, 4, 4, 4)
    txtFFmpegFilter.Name = "txtFFmpegFilter"
    txtFFmpegFilter.Size = New Size(1052, 26)
    txtFFmpegFilter.TabIndex = 77
    ' 
    ' LabelControl4
    ' 
    LabelControl4.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
    LabelControl4.Location = New Point(29, 856)
    LabelControl4.Margin = New Padding(4, 4, 4, 4)
    LabelControl4.Name = "LabelControl4"
    LabelControl4.Size = New Size(84, 16)
    LabelControl4.TabIndex = 78
    LabelControl4.Text = "FFmpeg Filter:"
    ' 
    ' btnRefreshFilter
    ' 
    btnRefreshFilter.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
    btnRefreshFilter.Location = New Point(1110, 854)
    btnRefreshFilter.Margin = New Padding(4, 4, 4, 4)
    btnRefreshFilter.Name = "btnRefreshFilter"
    btnRefreshFilter.Size = New Size(65, 22)
    btnRefreshFilter.TabIndex = 79
    btnRefreshFilter.Text = "Refresh"
    ' 
    ' btnRestoreSavedRemix
    ' 
    btnRestoreSavedRemix.Location = New Point(690, 9)
    btnRestoreSavedRemix.Margin = New Padding(4, 4, 4, 4)
    btnRestoreSavedRemix.Name = "btnRestoreSavedRemix"
    btnRestoreSavedRemix.Size = New Size(231, 29)
    btnRestoreSavedRemix.TabIndex = 82
    btnRestoreSavedRemix.Text = "Restore Saved Channel Mapping"
    ' 
    ' LabelControl5
    ' 
    LabelControl5.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
    LabelControl5.Location = New Point(43, 897)
    LabelControl5.Margin = New Padding(4, 4, 4, 4)
    LabelControl5.Name = "LabelControl5"
    LabelControl5.Size = New Size(280, 16)
    LabelControl5.TabIndex = 83
    LabelControl5.Text = "Channel Mapping Name (if you want to Restore):"
    ' 
    ' txtChannelMappingName
    ' 
    txtChannelMappingName.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
    txtChannelMappingName.Location = New Point(331, 892)
    txtChannelMappingName.Margin = New Padding(4, 4, 4, 4)
    txtChannelMappingName.Name = "txtChannelMappingName"
    txtChannelMappingName.Size = New Size(629, 26)
    txtChannelMappingName.TabIndex = 84
    txtChannelMappingName.ToolTip = "Entering a Mapping Name will force the current mapping to be Saved to a file fo" &
    "r Reuse"
    ' 
    ' frmRemixDef
    ' 
    AcceptButton = btnSave
    Appearance.Options.UseFont = True
    AutoScaleDimensions = New SizeF(120F, 120F)
    AutoScaleMode = AutoScaleMode.Dpi
    CancelButton = btnCancel
    ClientSize = New Size(1558, 932)
    Controls.Add(txtChannelMappingName)
    Controls.Add(LabelControl5)
    Controls.Add(btnRestoreSavedRemix)
    Controls.Add(btnRefreshFilter)
    Controls.Add(LabelControl4)
    Controls.Add(txtFFmpegFilter)
    Controls.Add(cboOutputLayout)
    Controls.Add(cboInputLayout)
    Controls.Add(LabelControl3)
    Controls.Add(LabelControl2)
    Controls.Add(btnCancel)
    Controls.Add(chbtnSelect)
    Controls.Add(chkbtnCreateLink)
    Controls.Add(btnClear)
    Controls.Add(chkEditOutputChannels)
    Controls.Add(LabelControl1)
    Controls.Add(btnSave)
    Controls.Add(lblSourceType)
    Controls.Add(chkEditSourceChannels)
    Controls.Add(DiagramControl1)
    Controls.Add(PanAndZoomDockPanel1)
    IconOptions.Icon = CType(resources.GetObject("frmRemixDef.IconOptions.Icon"), Drawing.Icon)
    Margin = New Padding(4, 4, 4, 4)
    MinimizeBox = False
    MinimumSize = New Size(878, 597)
    Name = "frmRemixDef"
    SizeGripStyle = SizeGripStyle.Show
    StartPosition = FormStartPosition.CenterParent
    Text = "User Defined Remix Channel Mapping"
    CType(DiagramControl1, ComponentModel.ISupportInitialize).EndInit()
    CType(chkEditSourceChannels.Properties, ComponentModel.ISupportInitialize).EndInit()
    CType(chkEditOutputChannels.Properties, ComponentModel.ISupportInitialize).EndInit()
    CType(DiagramDataBindingController1.TemplateDiagram, ComponentModel.ISupportInitialize).EndInit()
    CType(DiagramDataBindingController1, ComponentModel.ISupportInitialize).EndInit()
    CType(cboInputLayout.Properties, ComponentModel.ISupportInitialize).EndInit()
    CType(cboOutputLayout.Properties, ComponentModel.ISupportInitialize).EndInit()
    CType(DockManager1, ComponentModel.ISupportInitialize).EndInit()
    CType(txtFFmpegFilter.Properties, ComponentModel.ISupportInitialize).EndInit()
    CType(txtChannelMappingName.Properties, ComponentModel.ISupportInitialize).EndInit()
    ResumeLayout(False)
    PerformLayout()
    End Sub
    Friend WithEvents DiagramControl1 As DevExpress.XtraDiagram.DiagramControl
    Friend WithEvents chkEditSourceChannels As DevExpress.XtraEditors.CheckedComboBoxEdit
    Friend WithEvents lblSourceType As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkEditOutputChannels As DevExpress.XtraEditors.CheckedComboBoxEdit
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkbtnCreateLink As DevExpress.XtraEditors.CheckButton
    Friend WithEvents chbtnSelect As DevExpress.XtraEditors.CheckButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DiagramDataBindingController1 As DevExpress.XtraDiagram.DiagramDataBindingController
    Friend WithEvents cboInputLayout As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboOutputLayout As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents PanAndZoomDockPanel1 As DevExpress.XtraDiagram.Docking.PanAndZoomDockPanel
    Friend WithEvents DockManager1 As DevExpress.XtraBars.Docking.DockManager
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtFFmpegFilter As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnRefreshFilter As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRestoreSavedRemix As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtChannelMappingName As DevExpress.XtraEditors.TextEdit
End Class
