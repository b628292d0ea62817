<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmReSample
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmReSample))
        btnClear = New DevExpress.XtraEditors.SimpleButton()
        btnConvert = New DevExpress.XtraEditors.SimpleButton()
        btnRemove = New DevExpress.XtraEditors.SimpleButton()
        btnAddFiles = New DevExpress.XtraEditors.SimpleButton()
        btnAddFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        Label1 = New DevExpress.XtraEditors.LabelControl()
        btnStop = New DevExpress.XtraEditors.SimpleButton()
        Label2 = New DevExpress.XtraEditors.LabelControl()
        cboResampleRate = New DevExpress.XtraEditors.ComboBoxEdit()
        Label3 = New DevExpress.XtraEditors.LabelControl()
        btnAddSubFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        cboResampleBits = New DevExpress.XtraEditors.ComboBoxEdit()
        Label5 = New DevExpress.XtraEditors.LabelControl()
        Label6 = New DevExpress.XtraEditors.LabelControl()
        GridControl1 = New DevExpress.XtraGrid.GridControl()
        GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        XtraAddFilesDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        cboOutputFiles = New DevExpress.XtraEditors.ComboBoxEdit()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        txtDestination = New DevExpress.XtraEditors.TextEdit()
        btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        SpinEditProcessors = New DevExpress.XtraEditors.SpinEdit()
        CType(cboResampleRate.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboResampleBits.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridView1, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboOutputFiles.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtDestination.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(SpinEditProcessors.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnClear
        ' 
        btnClear.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnClear.Enabled = False
        btnClear.Location = New Point(1059, 188)
        btnClear.Margin = New Padding(4)
        btnClear.Name = "btnClear"
        btnClear.Size = New Size(110, 28)
        btnClear.TabIndex = 28
        btnClear.Text = "Clear List"
        ' 
        ' btnConvert
        ' 
        btnConvert.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnConvert.Enabled = False
        btnConvert.Location = New Point(1059, 643)
        btnConvert.Margin = New Padding(4)
        btnConvert.Name = "btnConvert"
        btnConvert.Size = New Size(110, 28)
        btnConvert.TabIndex = 27
        btnConvert.Text = "Convert"
        ' 
        ' btnRemove
        ' 
        btnRemove.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnRemove.Enabled = False
        btnRemove.Location = New Point(1059, 153)
        btnRemove.Margin = New Padding(4)
        btnRemove.Name = "btnRemove"
        btnRemove.Size = New Size(110, 28)
        btnRemove.TabIndex = 26
        btnRemove.Text = "Remove"
        ' 
        ' btnAddFiles
        ' 
        btnAddFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddFiles.Location = New Point(1059, 102)
        btnAddFiles.Margin = New Padding(4)
        btnAddFiles.Name = "btnAddFiles"
        btnAddFiles.Size = New Size(110, 28)
        btnAddFiles.TabIndex = 25
        btnAddFiles.Text = "Add Files"
        ' 
        ' btnAddFolderFiles
        ' 
        btnAddFolderFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddFolderFiles.Location = New Point(1059, 66)
        btnAddFolderFiles.Margin = New Padding(4)
        btnAddFolderFiles.Name = "btnAddFolderFiles"
        btnAddFolderFiles.Size = New Size(110, 28)
        btnAddFolderFiles.TabIndex = 24
        btnAddFolderFiles.Text = "Add Folder(s)"
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Label1.Location = New Point(14, 619)
        Label1.Margin = New Padding(4)
        Label1.Name = "Label1"
        Label1.Size = New Size(80, 16)
        Label1.TabIndex = 29
        Label1.Text = "Status: Ready"
        ' 
        ' btnStop
        ' 
        btnStop.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnStop.Enabled = False
        btnStop.Location = New Point(1059, 609)
        btnStop.Margin = New Padding(4)
        btnStop.Name = "btnStop"
        btnStop.Size = New Size(110, 28)
        btnStop.TabIndex = 30
        btnStop.Text = "Stop"
        ' 
        ' Label2
        ' 
        Label2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Label2.Location = New Point(755, 619)
        Label2.Margin = New Padding(4)
        Label2.Name = "Label2"
        Label2.Size = New Size(76, 16)
        Label2.TabIndex = 31
        Label2.Text = "Resample to:"
        ' 
        ' cboResampleRate
        ' 
        cboResampleRate.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cboResampleRate.Location = New Point(832, 615)
        cboResampleRate.Margin = New Padding(4)
        cboResampleRate.Name = "cboResampleRate"
        cboResampleRate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboResampleRate.Properties.Items.AddRange(New Object() {"", "44100", "48000", "88200", "96000", "176400", "192000"})
        cboResampleRate.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cboResampleRate.Size = New Size(77, 26)
        cboResampleRate.TabIndex = 32
        ' 
        ' Label3
        ' 
        Label3.Location = New Point(14, 11)
        Label3.Margin = New Padding(4)
        Label3.Name = "Label3"
        Label3.Size = New Size(311, 16)
        Label3.TabIndex = 33
        Label3.Text = "Resample any Stereo or Multichannel file (flac or wav)"
        ' 
        ' btnAddSubFolderFiles
        ' 
        btnAddSubFolderFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddSubFolderFiles.Location = New Point(1059, 31)
        btnAddSubFolderFiles.Margin = New Padding(4)
        btnAddSubFolderFiles.Name = "btnAddSubFolderFiles"
        btnAddSubFolderFiles.Size = New Size(110, 28)
        btnAddSubFolderFiles.TabIndex = 36
        btnAddSubFolderFiles.Text = "Add Sub Folders"
        ' 
        ' cboResampleBits
        ' 
        cboResampleBits.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cboResampleBits.Location = New Point(960, 616)
        cboResampleBits.Margin = New Padding(4)
        cboResampleBits.Name = "cboResampleBits"
        cboResampleBits.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboResampleBits.Properties.Items.AddRange(New Object() {"", "16", "24"})
        cboResampleBits.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cboResampleBits.Size = New Size(51, 26)
        cboResampleBits.TabIndex = 37
        ' 
        ' Label5
        ' 
        Label5.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Label5.Location = New Point(917, 620)
        Label5.Margin = New Padding(4)
        Label5.Name = "Label5"
        Label5.Size = New Size(20, 16)
        Label5.TabIndex = 38
        Label5.Text = "kHz"
        ' 
        ' Label6
        ' 
        Label6.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Label6.Location = New Point(1018, 621)
        Label6.Margin = New Padding(4)
        Label6.Name = "Label6"
        Label6.Size = New Size(14, 16)
        Label6.TabIndex = 39
        Label6.Text = "bit"
        ' 
        ' GridControl1
        ' 
        GridControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GridControl1.EmbeddedNavigator.Margin = New Padding(4)
        GridControl1.Font = New Font("Consolas", 8.25F)
        GridControl1.Location = New Point(12, 31)
        GridControl1.MainView = GridView1
        GridControl1.Margin = New Padding(4)
        GridControl1.Name = "GridControl1"
        GridControl1.Size = New Size(1038, 577)
        GridControl1.TabIndex = 53
        GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {GridView1})
        ' 
        ' GridView1
        ' 
        GridView1.Appearance.Row.Font = New Font("Consolas", 8.25F)
        GridView1.Appearance.Row.Options.UseFont = True
        GridView1.DetailHeight = 431
        GridView1.GridControl = GridControl1
        GridView1.Name = "GridView1"
        GridView1.OptionsBehavior.Editable = False
        GridView1.OptionsCustomization.AllowGroup = False
        GridView1.OptionsEditForm.PopupEditFormWidth = 933
        GridView1.OptionsSelection.MultiSelect = True
        GridView1.OptionsView.ShowGroupPanel = False
        ' 
        ' XtraFolderBrowserDialog1
        ' 
        XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Compact
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        XtraFolderBrowserDialog1.StartPosition = FormStartPosition.CenterParent
        ' 
        ' XtraAddFilesDialog
        ' 
        XtraAddFilesDialog.FileName = Nothing
        XtraAddFilesDialog.Multiselect = True
        XtraAddFilesDialog.StartPosition = FormStartPosition.CenterParent
        ' 
        ' cboOutputFiles
        ' 
        cboOutputFiles.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cboOutputFiles.Location = New Point(832, 646)
        cboOutputFiles.Margin = New Padding(4)
        cboOutputFiles.Name = "cboOutputFiles"
        cboOutputFiles.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboOutputFiles.Properties.Items.AddRange(New Object() {"Overwrite Source Files", "Remix Folder (under Source)", "User Defined Folder"})
        cboOutputFiles.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cboOutputFiles.Size = New Size(201, 26)
        cboOutputFiles.TabIndex = 60
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        LabelControl1.Location = New Point(670, 649)
        LabelControl1.Margin = New Padding(4)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(161, 16)
        LabelControl1.TabIndex = 59
        LabelControl1.Text = "Output (Resampled) Option:"
        ' 
        ' LabelControl2
        ' 
        LabelControl2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        LabelControl2.Location = New Point(14, 648)
        LabelControl2.Margin = New Padding(4)
        LabelControl2.Name = "LabelControl2"
        LabelControl2.Size = New Size(142, 16)
        LabelControl2.TabIndex = 85
        LabelControl2.Text = "Output Folder (optional):"
        ' 
        ' txtDestination
        ' 
        txtDestination.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        txtDestination.Location = New Point(159, 644)
        txtDestination.Margin = New Padding(4)
        txtDestination.Name = "txtDestination"
        txtDestination.Size = New Size(415, 26)
        txtDestination.TabIndex = 83
        ' 
        ' btnBrowse
        ' 
        btnBrowse.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnBrowse.Location = New Point(578, 642)
        btnBrowse.Margin = New Padding(4)
        btnBrowse.Name = "btnBrowse"
        btnBrowse.Size = New Size(63, 28)
        btnBrowse.TabIndex = 84
        btnBrowse.Text = "Browse"
        ' 
        ' LabelControl3
        ' 
        LabelControl3.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        LabelControl3.Location = New Point(1062, 555)
        LabelControl3.Margin = New Padding(4)
        LabelControl3.Name = "LabelControl3"
        LabelControl3.Size = New Size(62, 16)
        LabelControl3.TabIndex = 88
        LabelControl3.Text = "Processes:"
        ' 
        ' LabelControl4
        ' 
        LabelControl4.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        LabelControl4.Location = New Point(1062, 528)
        LabelControl4.Margin = New Padding(4)
        LabelControl4.Name = "LabelControl4"
        LabelControl4.Size = New Size(112, 16)
        LabelControl4.TabIndex = 87
        LabelControl4.Text = "Parallel Processing:"
        ' 
        ' SpinEditProcessors
        ' 
        SpinEditProcessors.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        SpinEditProcessors.EditValue = New Decimal(New Integer() {2, 0, 0, 0})
        SpinEditProcessors.Location = New Point(1128, 551)
        SpinEditProcessors.Margin = New Padding(4)
        SpinEditProcessors.Name = "SpinEditProcessors"
        SpinEditProcessors.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        SpinEditProcessors.Properties.Increment = New Decimal(New Integer() {2, 0, 0, 0})
        SpinEditProcessors.Properties.IsFloatValue = False
        SpinEditProcessors.Properties.MaskSettings.Set("mask", "N00")
        SpinEditProcessors.Properties.MaxValue = New Decimal(New Integer() {8, 0, 0, 0})
        SpinEditProcessors.Properties.MinValue = New Decimal(New Integer() {2, 0, 0, 0})
        SpinEditProcessors.Size = New Size(41, 26)
        SpinEditProcessors.TabIndex = 89
        ' 
        ' frmReSample
        ' 
        AutoScaleDimensions = New SizeF(7F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1178, 679)
        Controls.Add(SpinEditProcessors)
        Controls.Add(LabelControl3)
        Controls.Add(LabelControl4)
        Controls.Add(LabelControl2)
        Controls.Add(txtDestination)
        Controls.Add(btnBrowse)
        Controls.Add(cboOutputFiles)
        Controls.Add(LabelControl1)
        Controls.Add(GridControl1)
        Controls.Add(Label6)
        Controls.Add(Label5)
        Controls.Add(cboResampleBits)
        Controls.Add(btnAddSubFolderFiles)
        Controls.Add(Label3)
        Controls.Add(cboResampleRate)
        Controls.Add(Label2)
        Controls.Add(btnStop)
        Controls.Add(Label1)
        Controls.Add(btnClear)
        Controls.Add(btnConvert)
        Controls.Add(btnRemove)
        Controls.Add(btnAddFiles)
        Controls.Add(btnAddFolderFiles)
        IconOptions.Icon = CType(resources.GetObject("frmReSample.IconOptions.Icon"), Icon)
        Margin = New Padding(4)
        MinimumSize = New Size(1012, 462)
        Name = "frmReSample"
        SizeGripStyle = SizeGripStyle.Show
        Text = "ReSample (Stereo or MCH files)"
        CType(cboResampleRate.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboResampleBits.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(GridControl1, ComponentModel.ISupportInitialize).EndInit()
        CType(GridView1, ComponentModel.ISupportInitialize).EndInit()
        CType(cboOutputFiles.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(txtDestination.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(SpinEditProcessors.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnConvert As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddFolderFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnStop As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboResampleRate As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnAddSubFolderFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cboResampleBits As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Label6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents XtraAddFilesDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents cboOutputFiles As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Private WithEvents txtDestination As DevExpress.XtraEditors.TextEdit
    Private WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SpinEditProcessors As DevExpress.XtraEditors.SpinEdit
End Class
