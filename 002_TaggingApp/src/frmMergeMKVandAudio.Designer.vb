<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMergeMKVandAudio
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmMergeMKVandAudio))
        btnStop = New DevExpress.XtraEditors.SimpleButton()
        btnClear = New DevExpress.XtraEditors.SimpleButton()
        btnConvert = New DevExpress.XtraEditors.SimpleButton()
        btnRemove = New DevExpress.XtraEditors.SimpleButton()
        btnAddFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        GridControl1 = New DevExpress.XtraGrid.GridControl()
        GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        XtraAddFilesDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        Label1 = New DevExpress.XtraEditors.LabelControl()
        XtraFolderBrowserDialog2 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        BarManager1 = New DevExpress.XtraBars.BarManager(components)
        barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        PopupMenu1 = New DevExpress.XtraBars.PopupMenu(components)
        BarMenu = New DevExpress.XtraBars.BarSubItem()
        barCopySourceAlbumFolders = New DevExpress.XtraBars.BarButtonItem()
        barPreferences = New DevExpress.XtraBars.BarButtonItem()
        btnChannelVolume = New DevExpress.XtraEditors.SimpleButton()
        ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        chkRemoveExistingFLACStream = New DevExpress.XtraEditors.CheckEdit()
        cboOutputFormat = New DevExpress.XtraEditors.ComboBoxEdit()
        lblOutput = New DevExpress.XtraEditors.LabelControl()
        CType(GridControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridView1, ComponentModel.ISupportInitialize).BeginInit()
        CType(BarManager1, ComponentModel.ISupportInitialize).BeginInit()
        CType(PopupMenu1, ComponentModel.ISupportInitialize).BeginInit()
        CType(ProgressBarControl1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkRemoveExistingFLACStream.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboOutputFormat.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnStop
        ' 
        btnStop.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnStop.Enabled = False
        btnStop.Location = New Point(618, 442)
        btnStop.Name = "btnStop"
        btnStop.Size = New Size(80, 23)
        btnStop.TabIndex = 42
        btnStop.Text = "Stop"
        ' 
        ' btnClear
        ' 
        btnClear.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnClear.Enabled = False
        btnClear.Location = New Point(704, 111)
        btnClear.Name = "btnClear"
        btnClear.Size = New Size(82, 23)
        btnClear.TabIndex = 41
        btnClear.Text = "Clear List"
        ' 
        ' btnConvert
        ' 
        btnConvert.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnConvert.Enabled = False
        btnConvert.Location = New Point(704, 442)
        btnConvert.Name = "btnConvert"
        btnConvert.Size = New Size(82, 23)
        btnConvert.TabIndex = 40
        btnConvert.Text = "Merge Files"
        ' 
        ' btnRemove
        ' 
        btnRemove.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnRemove.Enabled = False
        btnRemove.Location = New Point(704, 82)
        btnRemove.Name = "btnRemove"
        btnRemove.Size = New Size(82, 23)
        btnRemove.TabIndex = 39
        btnRemove.Text = "Remove"
        ' 
        ' btnAddFolderFiles
        ' 
        btnAddFolderFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddFolderFiles.Location = New Point(704, 28)
        btnAddFolderFiles.Name = "btnAddFolderFiles"
        btnAddFolderFiles.Size = New Size(80, 23)
        btnAddFolderFiles.TabIndex = 37
        btnAddFolderFiles.Text = "Add Folder(s)"
        ' 
        ' GridControl1
        ' 
        GridControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GridControl1.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
        GridControl1.Location = New Point(12, 28)
        GridControl1.MainView = GridView1
        GridControl1.Name = "GridControl1"
        GridControl1.Size = New Size(686, 402)
        GridControl1.TabIndex = 54
        GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {GridView1})
        ' 
        ' GridView1
        ' 
        GridView1.Appearance.Row.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
        GridView1.Appearance.Row.Options.UseFont = True
        GridView1.GridControl = GridControl1
        GridView1.Name = "GridView1"
        GridView1.OptionsBehavior.EditingMode = DevExpress.XtraGrid.Views.Grid.GridEditingMode.Inplace
        GridView1.OptionsCustomization.AllowGroup = False
        GridView1.OptionsSelection.MultiSelect = True
        GridView1.OptionsView.ShowGroupPanel = False
        ' 
        ' XtraFolderBrowserDialog1
        ' 
        XtraFolderBrowserDialog1.DialogStyle = CType(1, DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle)
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        XtraFolderBrowserDialog1.ShowNewFolderButton = False
        XtraFolderBrowserDialog1.StartPosition = FormStartPosition.CenterParent
        ' 
        ' XtraAddFilesDialog
        ' 
        XtraAddFilesDialog.FileName = Nothing
        XtraAddFilesDialog.Multiselect = True
        XtraAddFilesDialog.StartPosition = FormStartPosition.CenterParent
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Label1.Location = New Point(12, 439)
        Label1.Name = "Label1"
        Label1.Size = New Size(69, 13)
        Label1.TabIndex = 55
        Label1.Text = "Status: Ready"
        ' 
        ' XtraFolderBrowserDialog2
        ' 
        XtraFolderBrowserDialog2.DialogStyle = CType(1, DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle)
        XtraFolderBrowserDialog2.SelectedPath = "XtraFolderBrowserDialog2"
        XtraFolderBrowserDialog2.StartPosition = FormStartPosition.CenterParent
        ' 
        ' BarManager1
        ' 
        BarManager1.DockControls.Add(barDockControlTop)
        BarManager1.DockControls.Add(barDockControlBottom)
        BarManager1.DockControls.Add(barDockControlLeft)
        BarManager1.DockControls.Add(barDockControlRight)
        BarManager1.Form = Me
        BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {BarButtonItem1, BarMenu, barCopySourceAlbumFolders, barPreferences})
        BarManager1.MaxItemId = 4
        ' 
        ' barDockControlTop
        ' 
        barDockControlTop.CausesValidation = False
        barDockControlTop.Dock = DockStyle.Top
        barDockControlTop.Location = New Point(0, 0)
        barDockControlTop.Manager = BarManager1
        barDockControlTop.Size = New Size(798, 0)
        ' 
        ' barDockControlBottom
        ' 
        barDockControlBottom.CausesValidation = False
        barDockControlBottom.Dock = DockStyle.Bottom
        barDockControlBottom.Location = New Point(0, 477)
        barDockControlBottom.Manager = BarManager1
        barDockControlBottom.Size = New Size(798, 0)
        ' 
        ' barDockControlLeft
        ' 
        barDockControlLeft.CausesValidation = False
        barDockControlLeft.Dock = DockStyle.Left
        barDockControlLeft.Location = New Point(0, 0)
        barDockControlLeft.Manager = BarManager1
        barDockControlLeft.Size = New Size(0, 477)
        ' 
        ' barDockControlRight
        ' 
        barDockControlRight.CausesValidation = False
        barDockControlRight.Dock = DockStyle.Right
        barDockControlRight.Location = New Point(798, 0)
        barDockControlRight.Manager = BarManager1
        barDockControlRight.Size = New Size(0, 477)
        ' 
        ' BarButtonItem1
        ' 
        BarButtonItem1.ActAsDropDown = True
        BarButtonItem1.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        BarButtonItem1.Caption = "Preferences"
        BarButtonItem1.DropDownControl = PopupMenu1
        BarButtonItem1.Id = 0
        BarButtonItem1.Name = "BarButtonItem1"
        ' 
        ' PopupMenu1
        ' 
        PopupMenu1.Manager = BarManager1
        PopupMenu1.Name = "PopupMenu1"
        ' 
        ' BarMenu
        ' 
        BarMenu.Caption = "Menu"
        BarMenu.Id = 1
        BarMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(barCopySourceAlbumFolders), New DevExpress.XtraBars.LinkPersistInfo(barPreferences)})
        BarMenu.Name = "BarMenu"
        BarMenu.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        ' 
        ' barCopySourceAlbumFolders
        ' 
        barCopySourceAlbumFolders.Caption = "Copy Source Album Folders"
        barCopySourceAlbumFolders.Id = 2
        barCopySourceAlbumFolders.Name = "barCopySourceAlbumFolders"
        barCopySourceAlbumFolders.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        ' 
        ' barPreferences
        ' 
        barPreferences.Caption = "Preferences"
        barPreferences.Id = 3
        barPreferences.Name = "barPreferences"
        ' 
        ' btnChannelVolume
        ' 
        btnChannelVolume.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnChannelVolume.Enabled = False
        btnChannelVolume.Location = New Point(704, 162)
        btnChannelVolume.Name = "btnChannelVolume"
        btnChannelVolume.Size = New Size(82, 23)
        btnChannelVolume.TabIndex = 93
        btnChannelVolume.Text = "Channel Volume"
        btnChannelVolume.Visible = False
        ' 
        ' ProgressBarControl1
        ' 
        ProgressBarControl1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ProgressBarControl1.Location = New Point(12, 461)
        ProgressBarControl1.Name = "ProgressBarControl1"
        ProgressBarControl1.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Solid
        ProgressBarControl1.Properties.ShowTitle = True
        ProgressBarControl1.Size = New Size(583, 10)
        ProgressBarControl1.TabIndex = 98
        ProgressBarControl1.Visible = False
        ' 
        ' chkRemoveExistingFLACStream
        ' 
        chkRemoveExistingFLACStream.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        chkRemoveExistingFLACStream.Location = New Point(427, 437)
        chkRemoveExistingFLACStream.MenuManager = BarManager1
        chkRemoveExistingFLACStream.Name = "chkRemoveExistingFLACStream"
        chkRemoveExistingFLACStream.Properties.Caption = "Remove Existing FLAC Stream"
        chkRemoveExistingFLACStream.Size = New Size(168, 18)
        chkRemoveExistingFLACStream.TabIndex = 103
        ' 
        ' cboOutputFormat
        ' 
        cboOutputFormat.Location = New Point(56, 6)
        cboOutputFormat.Name = "cboOutputFormat"
        cboOutputFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboOutputFormat.Properties.Items.AddRange(New Object() {"MKV", "MP4"})
        cboOutputFormat.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cboOutputFormat.Size = New Size(47, 20)
        cboOutputFormat.TabIndex = 114
        ' 
        ' lblOutput
        ' 
        lblOutput.Location = New Point(12, 9)
        lblOutput.Name = "lblOutput"
        lblOutput.Size = New Size(38, 13)
        lblOutput.TabIndex = 113
        lblOutput.Text = "Output:"
        ' 
        ' frmMergeMKVandAudio
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(798, 477)
        Controls.Add(cboOutputFormat)
        Controls.Add(lblOutput)
        Controls.Add(chkRemoveExistingFLACStream)
        Controls.Add(ProgressBarControl1)
        Controls.Add(btnChannelVolume)
        Controls.Add(Label1)
        Controls.Add(GridControl1)
        Controls.Add(btnStop)
        Controls.Add(btnClear)
        Controls.Add(btnConvert)
        Controls.Add(btnRemove)
        Controls.Add(btnAddFolderFiles)
        Controls.Add(barDockControlLeft)
        Controls.Add(barDockControlRight)
        Controls.Add(barDockControlBottom)
        Controls.Add(barDockControlTop)
        IconOptions.Icon = CType(resources.GetObject("frmMergeMKVandAudio.IconOptions.Icon"), Icon)
        MinimumSize = New Size(800, 489)
        Name = "frmMergeMKVandAudio"
        SizeGripStyle = SizeGripStyle.Show
        Text = "Merge MKV or MP4 Video files and FLAC Files"
        CType(GridControl1, ComponentModel.ISupportInitialize).EndInit()
        CType(GridView1, ComponentModel.ISupportInitialize).EndInit()
        CType(BarManager1, ComponentModel.ISupportInitialize).EndInit()
        CType(PopupMenu1, ComponentModel.ISupportInitialize).EndInit()
        CType(ProgressBarControl1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkRemoveExistingFLACStream.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboOutputFormat.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents btnStop As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnConvert As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddFolderFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents XtraAddFilesDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents XtraFolderBrowserDialog2 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barCopySourceAlbumFolders As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barPreferences As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnChannelVolume As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents chkRemoveExistingFLACStream As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cboOutputFormat As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblOutput As DevExpress.XtraEditors.LabelControl
End Class
