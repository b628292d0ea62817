Partial Class frmRenameMusicVideos
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddFolderFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRename As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents barBtnSplitMKVFile As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnReNumberFiles As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents beditDiscNumber As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemSpinEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents BarStaticItem1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraOpenMKVFile As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents XtraOpenMKVMergeExeDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents bbGetTracksFromMusicBrainz As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnTag As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents bbCopyTitleTagToNewName As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnPaste As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSplitMKVFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents btnSaveCue As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblRenameMode As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboRenameMode As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents bbPreferences As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents chkJRiverXMLFiles As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnDiscNoPrefix As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnEditSelctedTags As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnAddFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraAddFilesDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents btnCancelProcessing As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ProgressBarControl2 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents cboOutputFormat As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblOutput As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnPlay As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents UcntrlTagEditor1 As ucntrlTagEditor
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
End Class
