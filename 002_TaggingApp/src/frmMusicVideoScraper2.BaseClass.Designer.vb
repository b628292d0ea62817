Partial Class frmMusicVideoScraper2
    Inherits DevExpress.XtraEditors.XtraForm

End Class
