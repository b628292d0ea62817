<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRichTextConvertAndEdit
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
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmRichTextConvertAndEdit))
        Me.MemoEdit1 = New DevExpress.XtraEditors.MemoEdit()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCopyTracks = New DevExpress.XtraEditors.SimpleButton()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.BarSubItemRemove = New DevExpress.XtraBars.BarSubItem()
        Me.bbRemoveLeadingNumbers = New DevExpress.XtraBars.BarButtonItem()
        Me.bbRemoveTraingNumbers = New DevExpress.XtraBars.BarButtonItem()
        Me.bbRemoveBracketedText = New DevExpress.XtraBars.BarButtonItem()
        Me.bbRemoveText = New DevExpress.XtraBars.BarButtonItem()
        Me.bbEditUserDefined = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.bbPasteTracks = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.lblNoOfLines = New DevExpress.XtraEditors.LabelControl()
        CType(Me.MemoEdit1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' MemoEdit1
        ' 
        Me.MemoEdit1.Anchor = CType((((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left) Or AnchorStyles.Right), AnchorStyles)
        Me.MemoEdit1.Location = New Point(0, 29)
        Me.MemoEdit1.Name = "MemoEdit1"
        Me.MemoEdit1.Properties.Appearance.Font = New Font("Consolas", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Me.MemoEdit1.Properties.Appearance.Options.UseFont = True
        Me.MemoEdit1.Properties.WordWrap = False
        Me.MemoEdit1.Size = New Size(433, 362)
        Me.MemoEdit1.TabIndex = 0
        ' 
        ' btnClose
        ' 
        Me.btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btnClose.DialogResult = DialogResult.Cancel
        Me.btnClose.Location = New Point(343, 397)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New Size(78, 23)
        Me.btnClose.TabIndex = 55
        Me.btnClose.Text = "Cancel"
        ' 
        ' btnCopyTracks
        ' 
        Me.btnCopyTracks.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btnCopyTracks.Location = New Point(258, 397)
        Me.btnCopyTracks.Name = "btnCopyTracks"
        Me.btnCopyTracks.Size = New Size(79, 23)
        Me.btnCopyTracks.TabIndex = 54
        Me.btnCopyTracks.Text = "Copy Tracks"
        ' 
        ' BarManager1
        ' 
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbPasteTracks, Me.BarSubItemRemove, Me.bbRemoveLeadingNumbers, Me.bbRemoveTraingNumbers, Me.bbRemoveText, Me.bbEditUserDefined, Me.bbRemoveBracketedText})
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 9
        Me.BarManager1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1})
        ' 
        ' Bar2
        ' 
        Me.Bar2.AutoUpdateMergedBars = DevExpress.Utils.DefaultBoolean.False
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItemRemove), New DevExpress.XtraBars.LinkPersistInfo(Me.bbPasteTracks)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.OptionsBar.MultiLine = True
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Main menu"
        ' 
        ' BarSubItemRemove
        ' 
        Me.BarSubItemRemove.Caption = "Remove"
        Me.BarSubItemRemove.Id = 2
        Me.BarSubItemRemove.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbRemoveLeadingNumbers), New DevExpress.XtraBars.LinkPersistInfo(Me.bbRemoveTraingNumbers), New DevExpress.XtraBars.LinkPersistInfo(Me.bbRemoveBracketedText), New DevExpress.XtraBars.LinkPersistInfo(Me.bbRemoveText), New DevExpress.XtraBars.LinkPersistInfo(Me.bbEditUserDefined)})
        Me.BarSubItemRemove.Name = "BarSubItemRemove"
        ' 
        ' bbRemoveLeadingNumbers
        ' 
        Me.bbRemoveLeadingNumbers.Caption = "Remove Leading Numbers"
        Me.bbRemoveLeadingNumbers.Id = 3
        Me.bbRemoveLeadingNumbers.Name = "bbRemoveLeadingNumbers"
        ' 
        ' bbRemoveTraingNumbers
        ' 
        Me.bbRemoveTraingNumbers.Caption = "Remove Trailing Numbers"
        Me.bbRemoveTraingNumbers.Id = 4
        Me.bbRemoveTraingNumbers.Name = "bbRemoveTraingNumbers"
        ' 
        ' bbRemoveBracketedText
        ' 
        Me.bbRemoveBracketedText.Caption = "Remove '(Text in Brackets)'"
        Me.bbRemoveBracketedText.Id = 8
        Me.bbRemoveBracketedText.Name = "bbRemoveBracketedText"
        ' 
        ' bbRemoveText
        ' 
        Me.bbRemoveText.Caption = "Remove Text (below)"
        Me.bbRemoveText.Id = 6
        Me.bbRemoveText.Name = "bbRemoveText"
        ' 
        ' bbEditUserDefined
        ' 
        Me.bbEditUserDefined.Caption = "User Text:"
        Me.bbEditUserDefined.Edit = Me.RepositoryItemTextEdit1
        Me.bbEditUserDefined.Id = 7
        Me.bbEditUserDefined.Name = "bbEditUserDefined"
        ' 
        ' RepositoryItemTextEdit1
        ' 
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        ' 
        ' bbPasteTracks
        ' 
        Me.bbPasteTracks.Caption = "Paste Track Titles from Clipboard"
        Me.bbPasteTracks.Id = 0
        Me.bbPasteTracks.Name = "bbPasteTracks"
        ' 
        ' barDockControlTop
        ' 
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = DockStyle.Top
        Me.barDockControlTop.Location = New Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New Size(433, 29)
        ' 
        ' barDockControlBottom
        ' 
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = DockStyle.Bottom
        Me.barDockControlBottom.Location = New Point(0, 432)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New Size(433, 0)
        ' 
        ' barDockControlLeft
        ' 
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = DockStyle.Left
        Me.barDockControlLeft.Location = New Point(0, 29)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New Size(0, 403)
        ' 
        ' barDockControlRight
        ' 
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = DockStyle.Right
        Me.barDockControlRight.Location = New Point(433, 29)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New Size(0, 403)
        ' 
        ' lblNoOfLines
        ' 
        Me.lblNoOfLines.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.lblNoOfLines.Location = New Point(12, 402)
        Me.lblNoOfLines.Name = "lblNoOfLines"
        Me.lblNoOfLines.Size = New Size(0, 13)
        Me.lblNoOfLines.TabIndex = 60
        ' 
        ' frmRichTextConvertAndEdit
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(433, 432)
        ControlBox = False
        Controls.Add(Me.lblNoOfLines)
        Controls.Add(Me.btnClose)
        Controls.Add(Me.btnCopyTracks)
        Controls.Add(Me.MemoEdit1)
        Controls.Add(Me.barDockControlLeft)
        Controls.Add(Me.barDockControlRight)
        Controls.Add(Me.barDockControlBottom)
        Controls.Add(Me.barDockControlTop)
        IconOptions.Icon = CType(resources.GetObject("frmRichTextConvertAndEdit.IconOptions.Icon"), Icon)
        MinimumSize = New Size(435, 460)
        Name = "frmRichTextConvertAndEdit"
        SizeGripStyle = SizeGripStyle.Show
        StartPosition = FormStartPosition.CenterParent
        Text = "Track Text Editor"
        CType(Me.MemoEdit1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents MemoEdit1 As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCopyTracks As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents BarSubItemRemove As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbRemoveLeadingNumbers As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbRemoveTraingNumbers As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbRemoveText As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbPasteTracks As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents bbEditUserDefined As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents bbRemoveBracketedText As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents lblNoOfLines As DevExpress.XtraEditors.LabelControl
End Class
