' Holds the chapter editor's Matroska helper and file objects, declared WithEvents so Handles
' clauses can receive their events.
Partial Public Class frmMediaFileChapterEditor
    Inherits DevExpress.XtraEditors.XtraForm

    Private WithEvents oMatroskaHelper As VelsaVo.MatroskaHelper
    Private WithEvents oMatroskaFile As VelsaVo.MatroskaFile

End Class
