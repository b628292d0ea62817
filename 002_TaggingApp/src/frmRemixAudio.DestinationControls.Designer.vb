Partial Class frmRemixAudio
    Inherits DevExpress.XtraEditors.XtraForm

    Private WithEvents txtDestination As DevExpress.XtraEditors.TextEdit
    Private WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
End Class
