<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlayList2
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnAddFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOpenPlaylist = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSavePlaylist = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCopyFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.btnMoveUp = New DevExpress.XtraEditors.SimpleButton()
        Me.btnMoveDown = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemove = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClear = New DevExpress.XtraEditors.SimpleButton()
        Me.btnPreferences = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.txtPlaylistName = New DevExpress.XtraEditors.TextEdit()
        Me.lblInfo = New DevExpress.XtraEditors.LabelControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.txtPlaylistName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAddFiles
        '
        Me.btnAddFiles.Location = New System.Drawing.Point(12, 12)
        Me.btnAddFiles.Name = "btnAddFiles"
        Me.btnAddFiles.Size = New System.Drawing.Size(95, 23)
        Me.btnAddFiles.TabIndex = 0
        Me.btnAddFiles.Text = "Add Files..."
        '
        'btnOpenPlaylist
        '
        Me.btnOpenPlaylist.Location = New System.Drawing.Point(112, 12)
        Me.btnOpenPlaylist.Name = "btnOpenPlaylist"
        Me.btnOpenPlaylist.Size = New System.Drawing.Size(95, 23)
        Me.btnOpenPlaylist.TabIndex = 1
        Me.btnOpenPlaylist.Text = "Open Playlist..."
        '
        'btnSavePlaylist
        '
        Me.btnSavePlaylist.Location = New System.Drawing.Point(212, 12)
        Me.btnSavePlaylist.Name = "btnSavePlaylist"
        Me.btnSavePlaylist.Size = New System.Drawing.Size(95, 23)
        Me.btnSavePlaylist.TabIndex = 2
        Me.btnSavePlaylist.Text = "Save Playlist..."
        '
        'btnCopyFiles
        '
        Me.btnCopyFiles.Location = New System.Drawing.Point(312, 12)
        Me.btnCopyFiles.Name = "btnCopyFiles"
        Me.btnCopyFiles.Size = New System.Drawing.Size(95, 23)
        Me.btnCopyFiles.TabIndex = 3
        Me.btnCopyFiles.Text = "Copy Files To..."
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Location = New System.Drawing.Point(432, 12)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(75, 23)
        Me.btnMoveUp.TabIndex = 4
        Me.btnMoveUp.Text = "Move Up"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Location = New System.Drawing.Point(512, 12)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(75, 23)
        Me.btnMoveDown.TabIndex = 5
        Me.btnMoveDown.Text = "Move Down"
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(592, 12)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 6
        Me.btnRemove.Text = "Remove"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(672, 12)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 7
        Me.btnClear.Text = "Clear"
        '
        'btnPreferences
        '
        Me.btnPreferences.Location = New System.Drawing.Point(772, 12)
        Me.btnPreferences.Name = "btnPreferences"
        Me.btnPreferences.Size = New System.Drawing.Size(95, 23)
        Me.btnPreferences.TabIndex = 8
        Me.btnPreferences.Text = "Preferences..."
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(12, 48)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(70, 13)
        Me.LabelControl1.TabIndex = 10
        Me.LabelControl1.Text = "Playlist name:"
        '
        'txtPlaylistName
        '
        Me.txtPlaylistName.Location = New System.Drawing.Point(90, 45)
        Me.txtPlaylistName.Name = "txtPlaylistName"
        Me.txtPlaylistName.Size = New System.Drawing.Size(300, 20)
        Me.txtPlaylistName.TabIndex = 11
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(410, 48)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(450, 13)
        Me.lblInfo.TabIndex = 12
        Me.lblInfo.Text = "Add or drop audio files, or open a playlist"
        '
        'GridControl1
        '
        Me.GridControl1.AllowDrop = True
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Location = New System.Drawing.Point(12, 74)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(860, 400)
        Me.GridControl1.TabIndex = 13
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsCustomization.AllowSort = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'frmPlayList2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(884, 486)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.txtPlaylistName)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.btnPreferences)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnMoveDown)
        Me.Controls.Add(Me.btnMoveUp)
        Me.Controls.Add(Me.btnCopyFiles)
        Me.Controls.Add(Me.btnSavePlaylist)
        Me.Controls.Add(Me.btnOpenPlaylist)
        Me.Controls.Add(Me.btnAddFiles)
        Me.Name = "frmPlayList2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Play List Editor"
        CType(Me.txtPlaylistName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnAddFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOpenPlaylist As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSavePlaylist As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCopyFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnMoveUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnMoveDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnPreferences As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtPlaylistName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
End Class
