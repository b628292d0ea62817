<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmConvertMP4AtmosCodecIDs
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        btnClearList = New DevExpress.XtraEditors.SimpleButton()
        btnOpenFolders = New DevExpress.XtraEditors.SimpleButton()
        GridControl1 = New DevExpress.XtraGrid.GridControl()
        GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        btnOpenMKVFile = New DevExpress.XtraEditors.SimpleButton()
        LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        btnClose = New DevExpress.XtraEditors.SimpleButton()
        btnConvert = New DevExpress.XtraEditors.SimpleButton()
        XtraOpenMPEGFile = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        ProgressBar1 = New DevExpress.XtraEditors.ProgressBarControl()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        txtDestination = New DevExpress.XtraEditors.TextEdit()
        btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        cboOutputFiles = New DevExpress.XtraEditors.ComboBoxEdit()
        LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        CType(GridControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridView1, ComponentModel.ISupportInitialize).BeginInit()
        CType(ProgressBar1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtDestination.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboOutputFiles.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnClearList
        ' 
        btnClearList.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnClearList.Location = New Point(965, 14)
        btnClearList.Name = "btnClearList"
        btnClearList.Size = New Size(74, 23)
        btnClearList.TabIndex = 108
        btnClearList.Text = "Clear List"
        ' 
        ' btnOpenFolders
        ' 
        btnOpenFolders.Location = New Point(106, 12)
        btnOpenFolders.Name = "btnOpenFolders"
        btnOpenFolders.Size = New Size(88, 25)
        btnOpenFolders.TabIndex = 103
        btnOpenFolders.Text = "Add Folders(s)"
        ' 
        ' GridControl1
        ' 
        GridControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GridControl1.Font = New Font("Consolas", 9F, FontStyle.Regular, GraphicsUnit.Point)
        GridControl1.Location = New Point(12, 42)
        GridControl1.MainView = GridView1
        GridControl1.Name = "GridControl1"
        GridControl1.Size = New Size(1027, 414)
        GridControl1.TabIndex = 107
        GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {GridView1})
        ' 
        ' GridView1
        ' 
        GridView1.Appearance.Row.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
        GridView1.Appearance.Row.Options.UseFont = True
        GridView1.GridControl = GridControl1
        GridView1.Name = "GridView1"
        GridView1.OptionsCustomization.AllowGroup = False
        GridView1.OptionsSelection.MultiSelect = True
        GridView1.OptionsView.ShowGroupPanel = False
        ' 
        ' btnOpenMKVFile
        ' 
        btnOpenMKVFile.Location = New Point(12, 12)
        btnOpenMKVFile.Name = "btnOpenMKVFile"
        btnOpenMKVFile.Size = New Size(88, 25)
        btnOpenMKVFile.TabIndex = 102
        btnOpenMKVFile.Text = "Add  File(s)"
        ' 
        ' LabelControl2
        ' 
        LabelControl2.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        LabelControl2.Appearance.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
        LabelControl2.Appearance.Options.UseFont = True
        LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        LabelControl2.Location = New Point(216, 19)
        LabelControl2.Name = "LabelControl2"
        LabelControl2.Size = New Size(329, 13)
        LabelControl2.TabIndex = 106
        LabelControl2.Text = "Supports TrueHD Atmos in M4A and MP4 files only"
        ' 
        ' btnClose
        ' 
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.Location = New Point(965, 476)
        btnClose.Name = "btnClose"
        btnClose.Size = New Size(74, 23)
        btnClose.TabIndex = 105
        btnClose.Text = "Close"
        ' 
        ' btnConvert
        ' 
        btnConvert.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnConvert.Enabled = False
        btnConvert.Location = New Point(885, 476)
        btnConvert.Name = "btnConvert"
        btnConvert.Size = New Size(74, 23)
        btnConvert.TabIndex = 104
        btnConvert.Text = "Convert"
        ' 
        ' XtraOpenMPEGFile
        ' 
        XtraOpenMPEGFile.FileName = Nothing
        XtraOpenMPEGFile.StartPosition = FormStartPosition.CenterParent
        ' 
        ' XtraFolderBrowserDialog1
        ' 
        XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Wide
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        XtraFolderBrowserDialog1.StartPosition = FormStartPosition.CenterParent
        ' 
        ' ProgressBar1
        ' 
        ProgressBar1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ProgressBar1.Location = New Point(12, 458)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Properties.Appearance.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
        ProgressBar1.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Solid
        ProgressBar1.Properties.ShowTitle = True
        ProgressBar1.Size = New Size(1027, 12)
        ProgressBar1.TabIndex = 109
        ProgressBar1.Visible = False
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        LabelControl1.Location = New Point(12, 482)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(120, 13)
        LabelControl1.TabIndex = 114
        LabelControl1.Text = "Output Folder (optional):"
        ' 
        ' txtDestination
        ' 
        txtDestination.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        txtDestination.Location = New Point(136, 479)
        txtDestination.Name = "txtDestination"
        txtDestination.Size = New Size(356, 20)
        txtDestination.TabIndex = 112
        ' 
        ' btnBrowse
        ' 
        btnBrowse.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnBrowse.Location = New Point(495, 477)
        btnBrowse.Name = "btnBrowse"
        btnBrowse.Size = New Size(50, 23)
        btnBrowse.TabIndex = 113
        btnBrowse.Text = "Browse"
        ' 
        ' cboOutputFiles
        ' 
        cboOutputFiles.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cboOutputFiles.Location = New Point(711, 479)
        cboOutputFiles.Name = "cboOutputFiles"
        cboOutputFiles.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboOutputFiles.Properties.Items.AddRange(New Object() {"Overwrite Source Files", "Remix Folder (under Source)", "User Defined Folder"})
        cboOutputFiles.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cboOutputFiles.Size = New Size(163, 20)
        cboOutputFiles.TabIndex = 111
        ' 
        ' LabelControl3
        ' 
        LabelControl3.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        LabelControl3.Location = New Point(569, 483)
        LabelControl3.Name = "LabelControl3"
        LabelControl3.Size = New Size(135, 13)
        LabelControl3.TabIndex = 110
        LabelControl3.Text = "Output (Converted) Option:"
        ' 
        ' frmConvertMP4AtmosCodecIDs
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1051, 511)
        Controls.Add(LabelControl1)
        Controls.Add(txtDestination)
        Controls.Add(btnBrowse)
        Controls.Add(cboOutputFiles)
        Controls.Add(LabelControl3)
        Controls.Add(ProgressBar1)
        Controls.Add(btnClearList)
        Controls.Add(btnOpenFolders)
        Controls.Add(GridControl1)
        Controls.Add(btnOpenMKVFile)
        Controls.Add(LabelControl2)
        Controls.Add(btnClose)
        Controls.Add(btnConvert)
        Name = "frmConvertMP4AtmosCodecIDs"
        Text = "frmConvertMP4AtmosCodecIDs"
        CType(GridControl1, ComponentModel.ISupportInitialize).EndInit()
        CType(GridView1, ComponentModel.ISupportInitialize).EndInit()
        CType(ProgressBar1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(txtDestination.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboOutputFiles.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents btnClearList As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOpenFolders As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnOpenMKVFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnConvert As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraOpenMPEGFile As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents ProgressBar1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Private WithEvents txtDestination As DevExpress.XtraEditors.TextEdit
    Private WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cboOutputFiles As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
End Class
