<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmBatchSplitPreferences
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmBatchSplitPreferences))
        btnSave = New DevExpress.XtraEditors.SimpleButton()
        btnCancel = New DevExpress.XtraEditors.SimpleButton()
        GroupBox1 = New DevExpress.XtraEditors.GroupControl()
        Label1 = New DevExpress.XtraEditors.LabelControl()
        pnlTempOptions = New DevExpress.XtraEditors.PanelControl()
        txtTempFolder = New DevExpress.XtraEditors.TextEdit()
        rbtnCreateChaptersInTemp = New DevExpress.XtraEditors.CheckEdit()
        rbtnCopySourceToTemp = New DevExpress.XtraEditors.CheckEdit()
        btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        lblTempFolder = New DevExpress.XtraEditors.LabelControl()
        rbtnUseTempFolder = New DevExpress.XtraEditors.CheckEdit()
        rbtnUseSourceFolder = New DevExpress.XtraEditors.CheckEdit()
        XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        cboMergeAppendMode = New DevExpress.XtraEditors.ComboBoxEdit()
        CType(GroupBox1, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox1.SuspendLayout()
        CType(pnlTempOptions, ComponentModel.ISupportInitialize).BeginInit()
        pnlTempOptions.SuspendLayout()
        CType(txtTempFolder.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(rbtnCreateChaptersInTemp.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(rbtnCopySourceToTemp.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(rbtnUseTempFolder.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(rbtnUseSourceFolder.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboMergeAppendMode.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnSave
        ' 
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSave.Location = New Point(408, 221)
        btnSave.Name = "btnSave"
        btnSave.Size = New Size(75, 23)
        btnSave.TabIndex = 4
        btnSave.Text = "Save"
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Location = New Point(489, 221)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(75, 23)
        btnCancel.TabIndex = 3
        btnCancel.Text = "Cancel"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Controls.Add(pnlTempOptions)
        GroupBox1.Controls.Add(rbtnUseTempFolder)
        GroupBox1.Controls.Add(rbtnUseSourceFolder)
        GroupBox1.Location = New Point(13, 2)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(551, 190)
        GroupBox1.TabIndex = 5
        GroupBox1.Text = "Batch Split Working Folder"
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(33, 80)
        Label1.Name = "Label1"
        Label1.Size = New Size(399, 13)
        Label1.TabIndex = 32
        Label1.Text = "NOTE: The Temporary Folder should your fastest local drive for best performance. "
        ' 
        ' pnlTempOptions
        ' 
        pnlTempOptions.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        pnlTempOptions.Controls.Add(txtTempFolder)
        pnlTempOptions.Controls.Add(rbtnCreateChaptersInTemp)
        pnlTempOptions.Controls.Add(rbtnCopySourceToTemp)
        pnlTempOptions.Controls.Add(btnBrowse)
        pnlTempOptions.Controls.Add(lblTempFolder)
        pnlTempOptions.Location = New Point(10, 101)
        pnlTempOptions.Name = "pnlTempOptions"
        pnlTempOptions.Size = New Size(539, 75)
        pnlTempOptions.TabIndex = 2
        ' 
        ' txtTempFolder
        ' 
        txtTempFolder.Location = New Point(90, 3)
        txtTempFolder.Name = "txtTempFolder"
        txtTempFolder.Size = New Size(368, 22)
        txtTempFolder.TabIndex = 33
        ' 
        ' rbtnCreateChaptersInTemp
        ' 
        rbtnCreateChaptersInTemp.Location = New Point(21, 52)
        rbtnCreateChaptersInTemp.Name = "rbtnCreateChaptersInTemp"
        rbtnCreateChaptersInTemp.Properties.Appearance.Options.UseFont = True
        rbtnCreateChaptersInTemp.Properties.Caption = "Create Chapter Files in Temporary Folder  (Copy Chapters back to Source on Completion)"
        rbtnCreateChaptersInTemp.Properties.CheckBoxOptions.Style = DevExpress.XtraEditors.Controls.CheckBoxStyle.SvgCheckBox1
        rbtnCreateChaptersInTemp.Size = New Size(509, 20)
        rbtnCreateChaptersInTemp.TabIndex = 34
        ' 
        ' rbtnCopySourceToTemp
        ' 
        rbtnCopySourceToTemp.Location = New Point(21, 29)
        rbtnCopySourceToTemp.Name = "rbtnCopySourceToTemp"
        rbtnCopySourceToTemp.Properties.Appearance.Options.UseFont = True
        rbtnCopySourceToTemp.Properties.Caption = "Copy Source File to Temporary  Folder prior to Split (Copy Chapters back to Source on" &
    " Completion)"
        rbtnCopySourceToTemp.Properties.CheckBoxOptions.Style = DevExpress.XtraEditors.Controls.CheckBoxStyle.SvgCheckBox1
        rbtnCopySourceToTemp.Size = New Size(511, 20)
        rbtnCopySourceToTemp.TabIndex = 33
        ' 
        ' btnBrowse
        ' 
        btnBrowse.Location = New Point(464, 1)
        btnBrowse.Name = "btnBrowse"
        btnBrowse.Size = New Size(68, 23)
        btnBrowse.TabIndex = 32
        btnBrowse.Text = "Browse"
        ' 
        ' lblTempFolder
        ' 
        lblTempFolder.Location = New Point(22, 6)
        lblTempFolder.Name = "lblTempFolder"
        lblTempFolder.Size = New Size(63, 13)
        lblTempFolder.TabIndex = 31
        lblTempFolder.Text = "Temp Folder:"
        ' 
        ' rbtnUseTempFolder
        ' 
        rbtnUseTempFolder.Location = New Point(12, 54)
        rbtnUseTempFolder.Name = "rbtnUseTempFolder"
        rbtnUseTempFolder.Properties.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Bold)
        rbtnUseTempFolder.Properties.Appearance.Options.UseFont = True
        rbtnUseTempFolder.Properties.Caption = "Use Temporary Folder"
        rbtnUseTempFolder.Properties.CheckBoxOptions.Style = DevExpress.XtraEditors.Controls.CheckBoxStyle.SvgCheckBox1
        rbtnUseTempFolder.Size = New Size(240, 20)
        rbtnUseTempFolder.TabIndex = 1
        ' 
        ' rbtnUseSourceFolder
        ' 
        rbtnUseSourceFolder.Location = New Point(12, 29)
        rbtnUseSourceFolder.Name = "rbtnUseSourceFolder"
        rbtnUseSourceFolder.Properties.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Bold)
        rbtnUseSourceFolder.Properties.Appearance.Options.UseFont = True
        rbtnUseSourceFolder.Properties.Caption = "Use Source Folder"
        rbtnUseSourceFolder.Properties.CheckBoxOptions.Style = DevExpress.XtraEditors.Controls.CheckBoxStyle.SvgCheckBox1
        rbtnUseSourceFolder.Size = New Size(185, 20)
        rbtnUseSourceFolder.TabIndex = 0
        ' 
        ' XtraFolderBrowserDialog1
        ' 
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        XtraFolderBrowserDialog1.SelectedPath = "XtraFolderBrowserDialog1"
        XtraFolderBrowserDialog1.ShowNewFolderButton = False
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Location = New Point(25, 206)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(103, 13)
        LabelControl1.TabIndex = 6
        LabelControl1.Text = "Merge Append Mode:"
        ' 
        ' cboMergeAppendMode
        ' 
        cboMergeAppendMode.Location = New Point(134, 203)
        cboMergeAppendMode.Name = "cboMergeAppendMode"
        cboMergeAppendMode.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboMergeAppendMode.Properties.DropDownRows = 2
        cboMergeAppendMode.Properties.Items.AddRange(New Object() {"File", "Track"})
        cboMergeAppendMode.Size = New Size(100, 22)
        cboMergeAppendMode.TabIndex = 7
        ' 
        ' frmBatchSplitPreferences
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(576, 256)
        ControlBox = False
        Controls.Add(cboMergeAppendMode)
        Controls.Add(LabelControl1)
        Controls.Add(GroupBox1)
        Controls.Add(btnSave)
        Controls.Add(btnCancel)
        FormBorderStyle = FormBorderStyle.FixedSingle
        IconOptions.Icon = CType(resources.GetObject("frmBatchSplitPreferences.IconOptions.Icon"), Icon)
        MinimumSize = New Size(578, 286)
        Name = "frmBatchSplitPreferences"
        Text = "Batch Split & Merge Preferences"
        CType(GroupBox1, ComponentModel.ISupportInitialize).EndInit()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        CType(pnlTempOptions, ComponentModel.ISupportInitialize).EndInit()
        pnlTempOptions.ResumeLayout(False)
        pnlTempOptions.PerformLayout()
        CType(txtTempFolder.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(rbtnCreateChaptersInTemp.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(rbtnCopySourceToTemp.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(rbtnUseTempFolder.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(rbtnUseSourceFolder.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboMergeAppendMode.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupBox1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents rbtnUseTempFolder As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents rbtnUseSourceFolder As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents rbtnCreateChaptersInTemp As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents rbtnCopySourceToTemp As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents pnlTempOptions As DevExpress.XtraEditors.PanelControl
    Private WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Private WithEvents lblTempFolder As DevExpress.XtraEditors.LabelControl
    Private WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtTempFolder As DevExpress.XtraEditors.TextEdit
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboMergeAppendMode As DevExpress.XtraEditors.ComboBoxEdit
End Class
