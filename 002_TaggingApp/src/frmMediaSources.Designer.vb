<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMediaSources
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMediaSources))
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton
        Me.btnAddMusic = New DevExpress.XtraEditors.SimpleButton
        Me.btnAddMusicVideos = New DevExpress.XtraEditors.SimpleButton
        Me.btnAddMovies = New DevExpress.XtraEditors.SimpleButton
        Me.btnAddTVSeries = New DevExpress.XtraEditors.SimpleButton
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl
        Me.lblReorder = New DevExpress.XtraEditors.LabelControl
        Me.btnMoveBottom = New DevExpress.XtraEditors.SimpleButton
        Me.btnMoveDown = New DevExpress.XtraEditors.SimpleButton
        Me.btnMoveUp = New DevExpress.XtraEditors.SimpleButton
        Me.btnMoveTop = New DevExpress.XtraEditors.SimpleButton
        Me.btnRemove = New DevExpress.XtraEditors.SimpleButton
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem
        Me.barBtnExportSourceFile = New DevExpress.XtraBars.BarButtonItem
        Me.barBtnImportSourceFile = New DevExpress.XtraBars.BarButtonItem
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        Me.XtraOpenCSVFileDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.XtraSaveFileDialog1 = New DevExpress.XtraEditors.XtraSaveFileDialog(Me.components)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(489, 500)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(93, 30)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(389, 500)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(93, 30)
        Me.btnSave.TabIndex = 8
        Me.btnSave.Text = "Save"
        '
        'btnAddMusic
        '
        Me.btnAddMusic.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnAddMusic.Location = New System.Drawing.Point(7, 41)
        Me.btnAddMusic.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAddMusic.Name = "btnAddMusic"
        Me.btnAddMusic.Size = New System.Drawing.Size(93, 30)
        Me.btnAddMusic.TabIndex = 15
        Me.btnAddMusic.Text = "Music (Audio)"
        '
        'btnAddMusicVideos
        '
        Me.btnAddMusicVideos.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnAddMusicVideos.Location = New System.Drawing.Point(7, 78)
        Me.btnAddMusicVideos.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAddMusicVideos.Name = "btnAddMusicVideos"
        Me.btnAddMusicVideos.Size = New System.Drawing.Size(93, 30)
        Me.btnAddMusicVideos.TabIndex = 16
        Me.btnAddMusicVideos.Text = "Music Videos"
        '
        'btnAddMovies
        '
        Me.btnAddMovies.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnAddMovies.Location = New System.Drawing.Point(7, 114)
        Me.btnAddMovies.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAddMovies.Name = "btnAddMovies"
        Me.btnAddMovies.Size = New System.Drawing.Size(93, 30)
        Me.btnAddMovies.TabIndex = 17
        Me.btnAddMovies.Text = "Movies"
        '
        'btnAddTVSeries
        '
        Me.btnAddTVSeries.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnAddTVSeries.Location = New System.Drawing.Point(7, 151)
        Me.btnAddTVSeries.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAddTVSeries.Name = "btnAddTVSeries"
        Me.btnAddTVSeries.Size = New System.Drawing.Size(93, 30)
        Me.btnAddTVSeries.TabIndex = 18
        Me.btnAddTVSeries.Text = "TV Series"
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.Controls.Add(Me.lblReorder)
        Me.GroupControl1.Controls.Add(Me.btnMoveBottom)
        Me.GroupControl1.Controls.Add(Me.btnMoveDown)
        Me.GroupControl1.Controls.Add(Me.btnMoveUp)
        Me.GroupControl1.Controls.Add(Me.btnMoveTop)
        Me.GroupControl1.Controls.Add(Me.btnRemove)
        Me.GroupControl1.Controls.Add(Me.btnAddMusic)
        Me.GroupControl1.Controls.Add(Me.btnAddMovies)
        Me.GroupControl1.Controls.Add(Me.btnAddTVSeries)
        Me.GroupControl1.Controls.Add(Me.btnAddMusicVideos)
        Me.GroupControl1.Location = New System.Drawing.Point(484, 34)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(107, 458)
        Me.GroupControl1.TabIndex = 21
        Me.GroupControl1.Text = "Add Sources"
        '
        'lblReorder
        '
        Me.lblReorder.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblReorder.Appearance.Options.UseTextOptions = True
        Me.lblReorder.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.lblReorder.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblReorder.Location = New System.Drawing.Point(8, 247)
        Me.lblReorder.Margin = New System.Windows.Forms.Padding(4)
        Me.lblReorder.Name = "lblReorder"
        Me.lblReorder.Size = New System.Drawing.Size(87, 16)
        Me.lblReorder.TabIndex = 30
        Me.lblReorder.Text = "Re-Order"
        '
        'btnMoveBottom
        '
        Me.btnMoveBottom.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnMoveBottom.ImageOptions.Image = CType(resources.GetObject("btnMoveBottom.ImageOptions.Image"), System.Drawing.Image)
        Me.btnMoveBottom.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnMoveBottom.Location = New System.Drawing.Point(33, 379)
        Me.btnMoveBottom.Margin = New System.Windows.Forms.Padding(4)
        Me.btnMoveBottom.Name = "btnMoveBottom"
        Me.btnMoveBottom.Size = New System.Drawing.Size(36, 28)
        Me.btnMoveBottom.TabIndex = 29
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnMoveDown.ImageOptions.Image = CType(resources.GetObject("btnMoveDown.ImageOptions.Image"), System.Drawing.Image)
        Me.btnMoveDown.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnMoveDown.Location = New System.Drawing.Point(33, 343)
        Me.btnMoveDown.Margin = New System.Windows.Forms.Padding(4)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(36, 28)
        Me.btnMoveDown.TabIndex = 28
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnMoveUp.ImageOptions.Image = CType(resources.GetObject("btnMoveUp.ImageOptions.Image"), System.Drawing.Image)
        Me.btnMoveUp.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnMoveUp.Location = New System.Drawing.Point(33, 307)
        Me.btnMoveUp.Margin = New System.Windows.Forms.Padding(4)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(36, 28)
        Me.btnMoveUp.TabIndex = 27
        '
        'btnMoveTop
        '
        Me.btnMoveTop.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnMoveTop.ImageOptions.Image = CType(resources.GetObject("btnMoveTop.ImageOptions.Image"), System.Drawing.Image)
        Me.btnMoveTop.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnMoveTop.Location = New System.Drawing.Point(33, 271)
        Me.btnMoveTop.Margin = New System.Windows.Forms.Padding(4)
        Me.btnMoveTop.Name = "btnMoveTop"
        Me.btnMoveTop.Size = New System.Drawing.Size(36, 28)
        Me.btnMoveTop.TabIndex = 26
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnRemove.Location = New System.Drawing.Point(8, 199)
        Me.btnRemove.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(93, 30)
        Me.btnRemove.TabIndex = 19
        Me.btnRemove.Text = "Remove"
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarSubItem1, Me.barBtnExportSourceFile, Me.barBtnImportSourceFile})
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 3
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem1)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.Text = "Main menu"
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "File"
        Me.BarSubItem1.Id = 0
        Me.BarSubItem1.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.BarSubItem1.ItemAppearance.Normal.Options.UseFont = True
        Me.BarSubItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnExportSourceFile), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnImportSourceFile)})
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'barBtnExportSourceFile
        '
        Me.barBtnExportSourceFile.Caption = "Export Source File"
        Me.barBtnExportSourceFile.Id = 1
        Me.barBtnExportSourceFile.Name = "barBtnExportSourceFile"
        '
        'barBtnImportSourceFile
        '
        Me.barBtnImportSourceFile.Caption = "Import Source File"
        Me.barBtnImportSourceFile.Id = 2
        Me.barBtnImportSourceFile.Name = "barBtnImportSourceFile"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Margin = New System.Windows.Forms.Padding(4)
        Me.barDockControlTop.Size = New System.Drawing.Size(598, 22)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 543)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Margin = New System.Windows.Forms.Padding(4)
        Me.barDockControlBottom.Size = New System.Drawing.Size(598, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 22)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Margin = New System.Windows.Forms.Padding(4)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 521)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(598, 22)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Margin = New System.Windows.Forms.Padding(4)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 521)
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(4)
        Me.GridControl1.Font = New System.Drawing.Font("Consolas", 9.0!)
        Me.GridControl1.Location = New System.Drawing.Point(14, 34)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        Me.GridControl1.Size = New System.Drawing.Size(463, 458)
        Me.GridControl1.TabIndex = 38
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.Row.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.GridView1.Appearance.Row.Options.UseFont = True
        Me.GridView1.DetailHeight = 431
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsEditForm.PopupEditFormWidth = 933
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'XtraFolderBrowserDialog1
        '
        Me.XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.WinXP
        Me.XtraFolderBrowserDialog1.Multiselect = True
        Me.XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False
        Me.XtraFolderBrowserDialog1.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        '
        'XtraOpenCSVFileDialog
        '
        Me.XtraOpenCSVFileDialog.FileName = Nothing
        Me.XtraOpenCSVFileDialog.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        '
        'XtraSaveFileDialog1
        '
        Me.XtraSaveFileDialog1.DefaultExt = "csv"
        Me.XtraSaveFileDialog1.FileName = "XtraSaveFileDialog1"
        Me.XtraSaveFileDialog1.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        '
        'frmMediaSources
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(598, 543)
        Me.ControlBox = False
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IconOptions.Icon = CType(resources.GetObject("frmMediaSources.IconOptions.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(600, 570)
        Me.Name = "frmMediaSources"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Media Source Folders"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddMusic As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddMusicVideos As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddMovies As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddTVSeries As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barBtnExportSourceFile As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnImportSourceFile As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents XtraOpenCSVFileDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents XtraSaveFileDialog1 As DevExpress.XtraEditors.XtraSaveFileDialog
    Friend WithEvents lblReorder As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnMoveBottom As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnMoveDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnMoveUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnMoveTop As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
End Class
