Imports TagLib
Imports DevExpress.XtraEditors
Imports TaggingApp.IsolatedStorage


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmBatchSplitAndJoinVideo
    Inherits DevExpress.XtraEditors.XtraForm

    Private ConfigManager As ConfigurationManager
    Private mdtSplitFiles As DataTable
    Private mdtFolders As DataTable
    Private mdtFiles As DataTable
    Private _CueProcessor As clsCUEfiles
    Private _LastSplitFolderSelected As String
    Private _LastJoinFolderSelected As String
    Private _PathToMkvMergeExe As String

    Public Event ProgressChanged As ProgressChangedEventHandler
    Public Event DebugPrint As DebugPrintEventHandler

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Runs only on explicit disposal, not from a finalizer. components owns BarManager1
            ' and the three dialogs, so disposing it releases them too.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base form is still disposed if a component's Dispose throws.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBatchSplitAndJoinVideo))
        Me.btnAddSubFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClear = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemove = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAddFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.btnStop = New DevExpress.XtraEditors.SimpleButton()
        Me.Label1 = New DevExpress.XtraEditors.LabelControl()
        Me.btnConvert = New DevExpress.XtraEditors.SimpleButton()
        Me.ProgressBar1 = New DevExpress.XtraEditors.ProgressBarControl()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        Me.XtraOpenMKVMergeExeDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.XtraAddFilesDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.rbtnJoinMKVfilesIntoOne = New DevExpress.XtraEditors.CheckEdit()
        Me.rbtnSplitMKVsIntoChapters = New DevExpress.XtraEditors.CheckEdit()
        Me.btnAddFolder = New DevExpress.XtraEditors.SimpleButton()
        Me.MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.ProgressBarMKVMerge = New DevExpress.XtraEditors.ProgressBarControl()
        CType(Me.ProgressBar1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnJoinMKVfilesIntoOne.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnSplitMKVsIntoChapters.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBarMKVMerge.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAddSubFolderFiles
        '
        Me.btnAddSubFolderFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddSubFolderFiles.Location = New System.Drawing.Point(574, 35)
        Me.btnAddSubFolderFiles.Name = "btnAddSubFolderFiles"
        Me.btnAddSubFolderFiles.Size = New System.Drawing.Size(92, 23)
        Me.btnAddSubFolderFiles.TabIndex = 1
        Me.btnAddSubFolderFiles.Text = "Add Sub Folders"
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Enabled = False
        Me.btnClear.Location = New System.Drawing.Point(389, 449)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(70, 23)
        Me.btnClear.TabIndex = 41
        Me.btnClear.Text = "Clear List"
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(313, 449)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(70, 23)
        Me.btnRemove.TabIndex = 40
        Me.btnRemove.Text = "Remove"
        '
        'btnAddFiles
        '
        Me.btnAddFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddFiles.Location = New System.Drawing.Point(574, 93)
        Me.btnAddFiles.Name = "btnAddFiles"
        Me.btnAddFiles.Size = New System.Drawing.Size(92, 23)
        Me.btnAddFiles.TabIndex = 2
        Me.btnAddFiles.Text = "Add Files"
        '
        'btnStop
        '
        Me.btnStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStop.Enabled = False
        Me.btnStop.Location = New System.Drawing.Point(472, 449)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(94, 23)
        Me.btnStop.TabIndex = 46
        Me.btnStop.Text = "Stop Processing"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(12, 454)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Status: Ready"
        '
        'btnConvert
        '
        Me.btnConvert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConvert.Enabled = False
        Me.btnConvert.Location = New System.Drawing.Point(572, 449)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(94, 23)
        Me.btnConvert.TabIndex = 44
        Me.btnConvert.Text = "Start Processing"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 102)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Properties.AutoHeight = True
        Me.ProgressBar1.Properties.ShowTitle = True
        Me.ProgressBar1.Properties.Step = 1
        Me.ProgressBar1.Size = New System.Drawing.Size(554, 20)
        Me.ProgressBar1.TabIndex = 47
        Me.ProgressBar1.Visible = False
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem1})
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 1
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem1)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.Text = "Main menu"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Preferences"
        Me.BarButtonItem1.Id = 0
        Me.BarButtonItem1.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.BarButtonItem1.ItemAppearance.Normal.Options.UseFont = True
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(678, 36)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 484)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(678, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 36)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 448)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(678, 36)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 448)
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Font = New System.Drawing.Font("Consolas", 9.0!)
        Me.GridControl1.Location = New System.Drawing.Point(12, 122)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(654, 315)
        Me.GridControl1.TabIndex = 52
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.Row.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.GridView1.Appearance.Row.Options.UseFont = True
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'XtraFolderBrowserDialog1
        '
        Me.XtraFolderBrowserDialog1.Description = "Select a folder with Media files"
        Me.XtraFolderBrowserDialog1.DialogStyle = CType(1, DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle)
        Me.XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False
        Me.XtraFolderBrowserDialog1.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'XtraOpenMKVMergeExeDialog
        '
        Me.XtraOpenMKVMergeExeDialog.FileName = "mkvmerge.exe"
        Me.XtraOpenMKVMergeExeDialog.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'XtraAddFilesDialog
        '
        Me.XtraAddFilesDialog.FileName = Nothing
        Me.XtraAddFilesDialog.Multiselect = True
        Me.XtraAddFilesDialog.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'rbtnJoinMKVfilesIntoOne
        '
        Me.rbtnJoinMKVfilesIntoOne.Location = New System.Drawing.Point(34, 56)
        Me.rbtnJoinMKVfilesIntoOne.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.rbtnJoinMKVfilesIntoOne.MenuManager = Me.BarManager1
        Me.rbtnJoinMKVfilesIntoOne.Name = "rbtnJoinMKVfilesIntoOne"
        Me.rbtnJoinMKVfilesIntoOne.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Bold)
        Me.rbtnJoinMKVfilesIntoOne.Properties.Appearance.Options.UseFont = True
        Me.rbtnJoinMKVfilesIntoOne.Properties.Caption = "Join Multiple MKV,  MKA, MP4 or M2TS files into a Single MKV with Chapters"
        Me.rbtnJoinMKVfilesIntoOne.Properties.CheckBoxOptions.Style = CType(2, DevExpress.XtraEditors.Controls.CheckBoxStyle)
        Me.rbtnJoinMKVfilesIntoOne.Size = New System.Drawing.Size(471, 22)
        Me.rbtnJoinMKVfilesIntoOne.TabIndex = 63
        '
        'rbtnSplitMKVsIntoChapters
        '
        Me.rbtnSplitMKVsIntoChapters.Location = New System.Drawing.Point(34, 33)
        Me.rbtnSplitMKVsIntoChapters.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.rbtnSplitMKVsIntoChapters.MenuManager = Me.BarManager1
        Me.rbtnSplitMKVsIntoChapters.Name = "rbtnSplitMKVsIntoChapters"
        Me.rbtnSplitMKVsIntoChapters.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Bold)
        Me.rbtnSplitMKVsIntoChapters.Properties.Appearance.Options.UseFont = True
        Me.rbtnSplitMKVsIntoChapters.Properties.Caption = "Split MKV files into Individual Chapter files"
        Me.rbtnSplitMKVsIntoChapters.Properties.CheckBoxOptions.Style = CType(2, DevExpress.XtraEditors.Controls.CheckBoxStyle)
        Me.rbtnSplitMKVsIntoChapters.Size = New System.Drawing.Size(343, 22)
        Me.rbtnSplitMKVsIntoChapters.TabIndex = 62
        '
        'btnAddFolder
        '
        Me.btnAddFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddFolder.Location = New System.Drawing.Point(574, 64)
        Me.btnAddFolder.Name = "btnAddFolder"
        Me.btnAddFolder.Size = New System.Drawing.Size(92, 23)
        Me.btnAddFolder.TabIndex = 68
        Me.btnAddFolder.Text = "Add Folder"
        '
        'MarqueeProgressBarControl1
        '
        Me.MarqueeProgressBarControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MarqueeProgressBarControl1.EditValue = 0
        Me.MarqueeProgressBarControl1.Location = New System.Drawing.Point(12, 100)
        Me.MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        Me.MarqueeProgressBarControl1.Properties.AutoHeight = True
        Me.MarqueeProgressBarControl1.Size = New System.Drawing.Size(554, 16)
        Me.MarqueeProgressBarControl1.TabIndex = 73
        Me.MarqueeProgressBarControl1.Visible = False
        '
        'ProgressBarMKVMerge
        '
        Me.ProgressBarMKVMerge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarMKVMerge.Location = New System.Drawing.Point(12, 80)
        Me.ProgressBarMKVMerge.Name = "ProgressBarMKVMerge"
        Me.ProgressBarMKVMerge.Properties.AutoHeight = True
        Me.ProgressBarMKVMerge.Properties.ShowTitle = True
        Me.ProgressBarMKVMerge.Size = New System.Drawing.Size(554, 20)
        Me.ProgressBarMKVMerge.TabIndex = 78
        Me.ProgressBarMKVMerge.Visible = False
        '
        'frmBatchSplitAndJoinVideo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(678, 484)
        Me.Controls.Add(Me.ProgressBarMKVMerge)
        Me.Controls.Add(Me.MarqueeProgressBarControl1)
        Me.Controls.Add(Me.btnAddFolder)
        Me.Controls.Add(Me.rbtnJoinMKVfilesIntoOne)
        Me.Controls.Add(Me.rbtnSplitMKVsIntoChapters)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnConvert)
        Me.Controls.Add(Me.btnAddSubFolderFiles)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAddFiles)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.IconOptions.Icon = CType(resources.GetObject("frmBatchSplitAndJoinVideo.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "frmBatchSplitAndJoinVideo"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Batch Split MKV Files Or Batch Join Files to Single MKV && MP4 file"
        CType(Me.ProgressBar1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnJoinMKVfilesIntoOne.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnSplitMKVsIntoChapters.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBarMKVMerge.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAddSubFolderFiles As DevExpress.XtraEditors.SimpleButton
    ''' <summary>
    ''' Clear, Remove, Stop and Start Processing all begin disabled, while the three add buttons
    ''' begin enabled. Whatever fills or empties the list, or starts a run, must switch these four
    ''' on and off itself.
    ''' </summary>
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnStop As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    ''' <summary>
    ''' Its caption is "Start Processing". It sits at the bottom right next to btnStop.
    ''' </summary>
    Friend WithEvents btnConvert As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ProgressBar1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    ''' <summary>
    ''' This is the only item on the main menu bar. Its Id is 0, which is why BarManager1.MaxItemId
    ''' is 1, so a newly added item takes the next id.
    ''' </summary>
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    ''' <summary>
    ''' Rows are read-only and MultiSelect is on, so several rows can be selected at once for
    ''' Remove. Grouping and the group panel are turned off.
    ''' </summary>
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Browsing starts from My Computer and the New Folder button is hidden, so only existing
    ''' folders can be picked.
    ''' </summary>
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    ''' <summary>
    ''' FileName is preset to mkvmerge.exe, so the dialog opens with that name already filled in.
    ''' </summary>
    Friend WithEvents XtraOpenMKVMergeExeDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    ''' <summary>
    ''' Multiselect is on, so one trip through the dialog can add several files. FileName is set to
    ''' Nothing so nothing is prefilled.
    ''' </summary>
    Friend WithEvents XtraAddFilesDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents btnAddFolder As DevExpress.XtraEditors.SimpleButton
    ''' <summary>
    ''' Sits over almost the same area as ProgressBar1 (y 100 against y 102). Both start hidden, and
    ''' showing both at once makes them overlap.
    ''' </summary>
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    ''' <summary>
    ''' Placed just above the other two bars at y 80, so it can stay visible alongside whichever of
    ''' them is shown.
    ''' </summary>
    Friend WithEvents ProgressBarMKVMerge As DevExpress.XtraEditors.ProgressBarControl
    ''' <summary>
    ''' The join option sits at y 56, just below the split option at y 33. Both are CheckEdits drawn
    ''' with the same check style.
    ''' </summary>
    Friend WithEvents rbtnJoinMKVfilesIntoOne As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents rbtnSplitMKVsIntoChapters As DevExpress.XtraEditors.CheckEdit
End Class
